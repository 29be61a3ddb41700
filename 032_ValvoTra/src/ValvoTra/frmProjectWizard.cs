/*
 * Runs a seven-step project wizard in one fixed-size dialog, where currentStep selects which of
 * seven group boxes setStep moves to the shared area at (240,10) and shows. The steps are name,
 * folder, target system, resolution, runtime edition, field style and channel. btnNext,
 * btnPrevious and the Enter/F2 keys call setStep to move between steps. The entry picked in cmbVTP
 * decides the route: the user-defined entry visits the resolution and edition steps, and any other
 * target skips them. That choice, or the checked edition, also filters the channel list. The last
 * step calls createProject, and saveProjectInfo writes a ProjektInfo.xml summary of the choices.
 */
using System;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra {
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class frmProjectWizard : global::System.Windows.Forms.Form {
        /// <summary>
        /// Stays null unless something adds to it; Dispose only disposes it when it is set.
        /// </summary>
        private global::System.ComponentModel.IContainer components;

        /// <summary>
        /// The form-level handlers are attached before InitializeComponent. Each control's handlers
        /// are attached by its property setter when InitializeComponent assigns the control.
        /// </summary>
        public frmProjectWizard()
        {
            // Closes the dialog when the Escape character is typed.
            KeyPress += new global::System.Windows.Forms.KeyPressEventHandler(frmProjectWizard_KeyPress);
            KeyUp += new global::System.Windows.Forms.KeyEventHandler(frmProjectWizard_KeyUp);
            Load += new global::System.EventHandler(frmProjectWizard_Load);
            // Saves the window state on every close, whether it comes from Cancel, Escape or the
            // title bar.
            FormClosing += new global::System.Windows.Forms.FormClosingEventHandler(frmProjectWizard_FormClosing);
            // Receives keys typed into child controls too, because InitializeComponent sets
            // KeyPreview.
            KeyDown += new global::System.Windows.Forms.KeyEventHandler(frmProjectWizard_KeyDown);
            // Must run after the form handlers are attached, since assigning the control
            // properties here runs their setters and wires their events.
            InitializeComponent();
        }

        /// <summary>
        /// Releases the component container and then the form itself.
        /// </summary>
        [global::System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                // Only the explicit dispose path (disposing == true) touches managed components;
                // the finalizer path skips them.
                if (disposing && components != null)
                {
                    components.Dispose();
                }
            }
            finally
            {
                // In finally, so the base form is disposed even if components.Dispose throws.
                base.Dispose(disposing);
            }
        }

        /// <summary>
        /// Builds every control at its design position and size, with all step groups spread over a
        /// 1127x667 client area. Load then shrinks the form to 647x408, and setStep moves the
        /// active group to (240,10), so only one step is in view. Texts starting with '*' are
        /// language keys that Load replaces through Language.GetString.
        /// </summary>
        [global::System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            var resources = new global::System.ComponentModel.ComponentResourceManager(typeof(frmProjectWizard));
            grpOverview = new global::System.Windows.Forms.GroupBox();
            picStepFieldStyle = new global::System.Windows.Forms.PictureBox();
            lblStepFieldStyle = new global::System.Windows.Forms.Label();
            picStepChannel = new global::System.Windows.Forms.PictureBox();
            lblStepChannel = new global::System.Windows.Forms.Label();
            picStepVTP = new global::System.Windows.Forms.PictureBox();
            lblStepVTP = new global::System.Windows.Forms.Label();
            picStep4 = new global::System.Windows.Forms.PictureBox();
            picStep3 = new global::System.Windows.Forms.PictureBox();
            picStep2 = new global::System.Windows.Forms.PictureBox();
            picStep1 = new global::System.Windows.Forms.PictureBox();
            lblStep4 = new global::System.Windows.Forms.Label();
            lblStep3 = new global::System.Windows.Forms.Label();
            lblStep2 = new global::System.Windows.Forms.Label();
            lblStep1 = new global::System.Windows.Forms.Label();
            grpStep1 = new global::System.Windows.Forms.GroupBox();
            txtProjectName = new global::System.Windows.Forms.TextBox();
            grpStep2 = new global::System.Windows.Forms.GroupBox();
            btnProjectDirectory = new global::System.Windows.Forms.Button();
            txtProjectDirectory = new global::System.Windows.Forms.TextBox();
            grpStep3 = new global::System.Windows.Forms.GroupBox();
            Label1 = new global::System.Windows.Forms.Label();
            rdbFormatUser = new global::System.Windows.Forms.RadioButton();
            rdbFormatStandard = new global::System.Windows.Forms.RadioButton();
            txtFormatHeight = new global::System.Windows.Forms.TextBox();
            txtFormatWidth = new global::System.Windows.Forms.TextBox();
            lstFormat = new global::System.Windows.Forms.ListBox();
            grpStep4 = new global::System.Windows.Forms.GroupBox();
            rdbCALROZODotNetServer = new global::System.Windows.Forms.RadioButton();
            rdbCALROZODotNetCompactPlus = new global::System.Windows.Forms.RadioButton();
            rdbCALROZODotNetPRO = new global::System.Windows.Forms.RadioButton();
            rdbCALROZODotNet = new global::System.Windows.Forms.RadioButton();
            btnCreateProject = new global::System.Windows.Forms.Button();
            btnCancel = new global::System.Windows.Forms.Button();
            fbdProjectDirectory = new global::System.Windows.Forms.FolderBrowserDialog();
            btnPrevious = new global::System.Windows.Forms.Button();
            btnNext = new global::System.Windows.Forms.Button();
            lblDesc = new global::System.Windows.Forms.Label();
            grpVTP = new global::System.Windows.Forms.GroupBox();
            pgrVTP = new global::System.Windows.Forms.PropertyGrid();
            cmbVTP = new global::System.Windows.Forms.ComboBox();
            grpChannel = new global::System.Windows.Forms.GroupBox();
            pgrChannel = new global::System.Windows.Forms.PropertyGrid();
            cmbChannel = new global::System.Windows.Forms.ComboBox();
            picInfo = new global::System.Windows.Forms.PictureBox();
            grpFieldStyle = new global::System.Windows.Forms.GroupBox();
            Button1 = new global::System.Windows.Forms.Button();
            cmbStyle = new global::System.Windows.Forms.ComboBox();
            rdbCALROZODotNetCompact = new global::System.Windows.Forms.RadioButton();
            grpOverview.SuspendLayout();
            ((global::System.ComponentModel.ISupportInitialize)picStepFieldStyle).BeginInit();
            ((global::System.ComponentModel.ISupportInitialize)picStepChannel).BeginInit();
            ((global::System.ComponentModel.ISupportInitialize)picStepVTP).BeginInit();
            ((global::System.ComponentModel.ISupportInitialize)picStep4).BeginInit();
            ((global::System.ComponentModel.ISupportInitialize)picStep3).BeginInit();
            ((global::System.ComponentModel.ISupportInitialize)picStep2).BeginInit();
            ((global::System.ComponentModel.ISupportInitialize)picStep1).BeginInit();
            grpStep1.SuspendLayout();
            grpStep2.SuspendLayout();
            grpStep3.SuspendLayout();
            grpStep4.SuspendLayout();
            grpVTP.SuspendLayout();
            grpChannel.SuspendLayout();
            ((global::System.ComponentModel.ISupportInitialize)picInfo).BeginInit();
            grpFieldStyle.SuspendLayout();
            SuspendLayout();
            // 
            // grpOverview
            // 
            grpOverview.Controls.Add(picStepFieldStyle);
            grpOverview.Controls.Add(lblStepFieldStyle);
            grpOverview.Controls.Add(picStepChannel);
            grpOverview.Controls.Add(lblStepChannel);
            grpOverview.Controls.Add(picStepVTP);
            grpOverview.Controls.Add(lblStepVTP);
            grpOverview.Controls.Add(picStep4);
            grpOverview.Controls.Add(picStep3);
            grpOverview.Controls.Add(picStep2);
            grpOverview.Controls.Add(picStep1);
            grpOverview.Controls.Add(lblStep4);
            grpOverview.Controls.Add(lblStep3);
            grpOverview.Controls.Add(lblStep2);
            grpOverview.Controls.Add(lblStep1);
            grpOverview.Location = new global::System.Drawing.Point(7, 10);
            grpOverview.Name = "grpOverview";
            grpOverview.Size = new global::System.Drawing.Size(226, 322);
            grpOverview.TabIndex = 0;
            grpOverview.TabStop = false;
            grpOverview.Text = "*frmProjectWizard_Overview";
            // 
            // picStepFieldStyle
            // 
            picStepFieldStyle.BackgroundImageLayout = global::System.Windows.Forms.ImageLayout.Stretch;
            picStepFieldStyle.Location = new global::System.Drawing.Point(6, 168);
            picStepFieldStyle.Name = "picStepFieldStyle";
            picStepFieldStyle.Size = new global::System.Drawing.Size(23, 22);
            picStepFieldStyle.TabIndex = 13;
            picStepFieldStyle.TabStop = false;
            // 
            // lblStepFieldStyle
            // 
            lblStepFieldStyle.AutoSize = true;
            lblStepFieldStyle.Location = new global::System.Drawing.Point(35, 173);
            lblStepFieldStyle.Name = "lblStepFieldStyle";
            lblStepFieldStyle.Size = new global::System.Drawing.Size(164, 13);
            lblStepFieldStyle.TabIndex = 12;
            lblStepFieldStyle.Text = "*frmProjectWizard_StepFieldStyle";
            // 
            // picStepChannel
            // 
            picStepChannel.BackgroundImageLayout = global::System.Windows.Forms.ImageLayout.Stretch;
            picStepChannel.Location = new global::System.Drawing.Point(6, 196);
            picStepChannel.Name = "picStepChannel";
            picStepChannel.Size = new global::System.Drawing.Size(23, 22);
            picStepChannel.TabIndex = 11;
            picStepChannel.TabStop = false;
            // 
            // lblStepChannel
            // 
            lblStepChannel.AutoSize = true;
            lblStepChannel.Location = new global::System.Drawing.Point(35, 202);
            lblStepChannel.Name = "lblStepChannel";
            lblStepChannel.Size = new global::System.Drawing.Size(158, 13);
            lblStepChannel.TabIndex = 10;
            lblStepChannel.Text = "*frmProjectWizard_StepChannel";
            // 
            // picStepVTP
            // 
            picStepVTP.BackgroundImageLayout = global::System.Windows.Forms.ImageLayout.Stretch;
            picStepVTP.Location = new global::System.Drawing.Point(6, 82);
            picStepVTP.Name = "picStepVTP";
            picStepVTP.Size = new global::System.Drawing.Size(23, 22);
            picStepVTP.TabIndex = 9;
            picStepVTP.TabStop = false;
            // 
            // lblStepVTP
            // 
            lblStepVTP.AutoSize = true;
            lblStepVTP.Location = new global::System.Drawing.Point(35, 88);
            lblStepVTP.Name = "lblStepVTP";
            lblStepVTP.Size = new global::System.Drawing.Size(140, 13);
            lblStepVTP.TabIndex = 8;
            lblStepVTP.Text = "*frmProjectWizard_StepVTP";
            // 
            // picStep4
            // 
            picStep4.BackgroundImageLayout = global::System.Windows.Forms.ImageLayout.Stretch;
            picStep4.Location = new global::System.Drawing.Point(6, 140);
            picStep4.Name = "picStep4";
            picStep4.Size = new global::System.Drawing.Size(23, 22);
            picStep4.TabIndex = 7;
            picStep4.TabStop = false;
            // 
            // picStep3
            // 
            picStep3.BackgroundImageLayout = global::System.Windows.Forms.ImageLayout.Stretch;
            picStep3.Location = new global::System.Drawing.Point(6, 112);
            picStep3.Name = "picStep3";
            picStep3.Size = new global::System.Drawing.Size(23, 22);
            picStep3.TabIndex = 6;
            picStep3.TabStop = false;
            // 
            // picStep2
            // 
            picStep2.BackgroundImageLayout = global::System.Windows.Forms.ImageLayout.Stretch;
            picStep2.Location = new global::System.Drawing.Point(6, 54);
            picStep2.Name = "picStep2";
            picStep2.Size = new global::System.Drawing.Size(23, 22);
            picStep2.TabIndex = 5;
            picStep2.TabStop = false;
            // 
            // picStep1
            // 
            picStep1.BackgroundImageLayout = global::System.Windows.Forms.ImageLayout.Stretch;
            picStep1.Location = new global::System.Drawing.Point(6, 26);
            picStep1.Name = "picStep1";
            picStep1.Size = new global::System.Drawing.Size(23, 22);
            picStep1.TabIndex = 4;
            picStep1.TabStop = false;
            // 
            // lblStep4
            // 
            lblStep4.AutoSize = true;
            lblStep4.Location = new global::System.Drawing.Point(35, 145);
            lblStep4.Name = "lblStep4";
            lblStep4.Size = new global::System.Drawing.Size(125, 13);
            lblStep4.TabIndex = 3;
            lblStep4.Text = "*frmProjectWizard_Step4";
            // 
            // lblStep3
            // 
            lblStep3.AutoSize = true;
            lblStep3.Location = new global::System.Drawing.Point(35, 117);
            lblStep3.Name = "lblStep3";
            lblStep3.Size = new global::System.Drawing.Size(125, 13);
            lblStep3.TabIndex = 2;
            lblStep3.Text = "*frmProjectWizard_Step3";
            // 
            // lblStep2
            // 
            lblStep2.AutoSize = true;
            lblStep2.Location = new global::System.Drawing.Point(35, 59);
            lblStep2.Name = "lblStep2";
            lblStep2.Size = new global::System.Drawing.Size(125, 13);
            lblStep2.TabIndex = 1;
            lblStep2.Text = "*frmProjectWizard_Step2";
            // 
            // lblStep1
            // 
            lblStep1.AutoSize = true;
            lblStep1.Location = new global::System.Drawing.Point(35, 31);
            lblStep1.Name = "lblStep1";
            lblStep1.Size = new global::System.Drawing.Size(125, 13);
            lblStep1.TabIndex = 0;
            lblStep1.Text = "*frmProjectWizard_Step1";
            // 
            // grpStep1
            // 
            grpStep1.Controls.Add(txtProjectName);
            grpStep1.Location = new global::System.Drawing.Point(240, 10);
            grpStep1.Name = "grpStep1";
            grpStep1.Size = new global::System.Drawing.Size(387, 322);
            grpStep1.TabIndex = 1;
            grpStep1.TabStop = false;
            grpStep1.Text = "*frmProjectWizard_Step1OfX";
            // 
            // txtProjectName
            // 
            txtProjectName.Location = new global::System.Drawing.Point(12, 28);
            txtProjectName.Name = "txtProjectName";
            txtProjectName.Size = new global::System.Drawing.Size(369, 20);
            txtProjectName.TabIndex = 0;
            // 
            // grpStep2
            // 
            grpStep2.Controls.Add(btnProjectDirectory);
            grpStep2.Controls.Add(txtProjectDirectory);
            grpStep2.Location = new global::System.Drawing.Point(13, 541);
            grpStep2.Name = "grpStep2";
            grpStep2.Size = new global::System.Drawing.Size(386, 102);
            grpStep2.TabIndex = 2;
            grpStep2.TabStop = false;
            grpStep2.Text = "*frmProjectWizard_Step2OfX";
            // 
            // btnProjectDirectory
            // 
            btnProjectDirectory.Location = new global::System.Drawing.Point(351, 28);
            btnProjectDirectory.Name = "btnProjectDirectory";
            btnProjectDirectory.Size = new global::System.Drawing.Size(29, 20);
            btnProjectDirectory.TabIndex = 2;
            btnProjectDirectory.Text = "...";
            btnProjectDirectory.UseVisualStyleBackColor = true;
            // 
            // txtProjectDirectory
            // 
            txtProjectDirectory.Location = new global::System.Drawing.Point(16, 28);
            txtProjectDirectory.Name = "txtProjectDirectory";
            txtProjectDirectory.Size = new global::System.Drawing.Size(329, 20);
            txtProjectDirectory.TabIndex = 1;
            // 
            // grpStep3
            // 
            grpStep3.Controls.Add(Label1);
            grpStep3.Controls.Add(rdbFormatUser);
            grpStep3.Controls.Add(rdbFormatStandard);
            grpStep3.Controls.Add(txtFormatHeight);
            grpStep3.Controls.Add(txtFormatWidth);
            grpStep3.Controls.Add(lstFormat);
            grpStep3.Location = new global::System.Drawing.Point(405, 369);
            grpStep3.Name = "grpStep3";
            grpStep3.Size = new global::System.Drawing.Size(375, 286);
            grpStep3.TabIndex = 2;
            grpStep3.TabStop = false;
            grpStep3.Text = "*frmProjectWizard_Step3OfX";
            // 
            // Label1
            // 
            Label1.Location = new global::System.Drawing.Point(196, 212);
            Label1.Name = "Label1";
            Label1.Size = new global::System.Drawing.Size(15, 15);
            Label1.TabIndex = 5;
            Label1.Text = "X";
            // 
            // rdbFormatUser
            // 
            rdbFormatUser.AutoSize = true;
            rdbFormatUser.Checked = true;
            rdbFormatUser.Location = new global::System.Drawing.Point(7, 209);
            rdbFormatUser.Name = "rdbFormatUser";
            rdbFormatUser.Size = new global::System.Drawing.Size(184, 17);
            rdbFormatUser.TabIndex = 4;
            rdbFormatUser.TabStop = true;
            rdbFormatUser.Text = "*frmProjectWizard_rdbFormatUser";
            rdbFormatUser.UseVisualStyleBackColor = true;
            // 
            // rdbFormatStandard
            // 
            rdbFormatStandard.AutoSize = true;
            rdbFormatStandard.Location = new global::System.Drawing.Point(7, 30);
            rdbFormatStandard.Name = "rdbFormatStandard";
            rdbFormatStandard.Size = new global::System.Drawing.Size(205, 17);
            rdbFormatStandard.TabIndex = 3;
            rdbFormatStandard.Text = "*frmProjectWizard_rdbFormatStandard";
            rdbFormatStandard.UseVisualStyleBackColor = true;
            // 
            // txtFormatHeight
            // 
            txtFormatHeight.Location = new global::System.Drawing.Point(212, 209);
            txtFormatHeight.MaxLength = 4;
            txtFormatHeight.Name = "txtFormatHeight";
            txtFormatHeight.Size = new global::System.Drawing.Size(60, 20);
            txtFormatHeight.TabIndex = 2;
            txtFormatHeight.TextAlign = global::System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // txtFormatWidth
            // 
            txtFormatWidth.Location = new global::System.Drawing.Point(132, 209);
            txtFormatWidth.MaxLength = 4;
            txtFormatWidth.Name = "txtFormatWidth";
            txtFormatWidth.Size = new global::System.Drawing.Size(60, 20);
            txtFormatWidth.TabIndex = 1;
            txtFormatWidth.TextAlign = global::System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // lstFormat
            // 
            lstFormat.FormattingEnabled = true;
            lstFormat.Location = new global::System.Drawing.Point(131, 30);
            lstFormat.Name = "lstFormat";
            lstFormat.Size = new global::System.Drawing.Size(141, 173);
            lstFormat.TabIndex = 0;
            // 
            // grpStep4
            // 
            grpStep4.Controls.Add(rdbCALROZODotNetCompact);
            grpStep4.Controls.Add(rdbCALROZODotNetServer);
            grpStep4.Controls.Add(rdbCALROZODotNetCompactPlus);
            grpStep4.Controls.Add(rdbCALROZODotNetPRO);
            grpStep4.Controls.Add(rdbCALROZODotNet);
            grpStep4.Location = new global::System.Drawing.Point(12, 379);
            grpStep4.Name = "grpStep4";
            grpStep4.Size = new global::System.Drawing.Size(361, 156);
            grpStep4.TabIndex = 2;
            grpStep4.TabStop = false;
            grpStep4.Text = "*frmProjectWizard_Step4OfX";
            // 
            // rdbCALROZODotNetServer
            // 
            rdbCALROZODotNetServer.AutoSize = true;
            rdbCALROZODotNetServer.Location = new global::System.Drawing.Point(18, 19);
            rdbCALROZODotNetServer.Name = "rdbCALROZODotNetServer";
            rdbCALROZODotNetServer.Size = new global::System.Drawing.Size(122, 17);
            rdbCALROZODotNetServer.TabIndex = 6;
            rdbCALROZODotNetServer.Text = "*CALROZO_DotNetServer";
            rdbCALROZODotNetServer.UseVisualStyleBackColor = true;
            // 
            // rdbCALROZODotNetCompactPlus
            // 
            rdbCALROZODotNetCompactPlus.AutoSize = true;
            rdbCALROZODotNetCompactPlus.Location = new global::System.Drawing.Point(17, 88);
            rdbCALROZODotNetCompactPlus.Name = "rdbCALROZODotNetCompactPlus";
            rdbCALROZODotNetCompactPlus.Size = new global::System.Drawing.Size(153, 17);
            rdbCALROZODotNetCompactPlus.TabIndex = 5;
            rdbCALROZODotNetCompactPlus.Text = "*CALROZO_DotNetCompactPlus";
            rdbCALROZODotNetCompactPlus.UseVisualStyleBackColor = true;
            // 
            // rdbCALROZODotNetPRO
            // 
            rdbCALROZODotNetPRO.AutoSize = true;
            rdbCALROZODotNetPRO.Checked = true;
            rdbCALROZODotNetPRO.Location = new global::System.Drawing.Point(17, 42);
            rdbCALROZODotNetPRO.Name = "rdbCALROZODotNetPRO";
            rdbCALROZODotNetPRO.Size = new global::System.Drawing.Size(107, 17);
            rdbCALROZODotNetPRO.TabIndex = 4;
            rdbCALROZODotNetPRO.TabStop = true;
            rdbCALROZODotNetPRO.Text = "*CALROZO_DotNetPro";
            rdbCALROZODotNetPRO.UseVisualStyleBackColor = true;
            // 
            // rdbCALROZODotNet
            // 
            rdbCALROZODotNet.AutoSize = true;
            rdbCALROZODotNet.Location = new global::System.Drawing.Point(18, 65);
            rdbCALROZODotNet.Name = "rdbCALROZODotNet";
            rdbCALROZODotNet.Size = new global::System.Drawing.Size(114, 17);
            rdbCALROZODotNet.TabIndex = 3;
            rdbCALROZODotNet.Text = "*CALROZO_DotNetLight";
            rdbCALROZODotNet.UseVisualStyleBackColor = true;
            // 
            // btnCreateProject
            // 
            btnCreateProject.DialogResult = global::System.Windows.Forms.DialogResult.OK;
            btnCreateProject.Enabled = false;
            btnCreateProject.Location = new global::System.Drawing.Point(484, 337);
            btnCreateProject.Name = "btnCreateProject";
            btnCreateProject.Size = new global::System.Drawing.Size(108, 29);
            btnCreateProject.TabIndex = 3;
            btnCreateProject.Text = "*frmProjectWizard_btnCreateProject";
            btnCreateProject.UseVisualStyleBackColor = true;
            // 
            // btnCancel
            // 
            btnCancel.DialogResult = global::System.Windows.Forms.DialogResult.Cancel;
            btnCancel.Image = global::ValvoTra.My.Resources.Resources.btnCancel_24;
            btnCancel.Location = new global::System.Drawing.Point(7, 338);
            btnCancel.Name = "btnCancel";
            btnCancel.Size = new global::System.Drawing.Size(108, 29);
            btnCancel.TabIndex = 4;
            btnCancel.Text = "*btnCancel";
            btnCancel.TextAlign = global::System.Drawing.ContentAlignment.MiddleRight;
            btnCancel.TextImageRelation = global::System.Windows.Forms.TextImageRelation.ImageBeforeText;
            btnCancel.UseVisualStyleBackColor = true;
            // 
            // btnPrevious
            // 
            btnPrevious.BackgroundImage = global::ValvoTra.My.Resources.Resources.button_links1;
            btnPrevious.BackgroundImageLayout = global::System.Windows.Forms.ImageLayout.Stretch;
            btnPrevious.Location = new global::System.Drawing.Point(449, 337);
            btnPrevious.Name = "btnPrevious";
            btnPrevious.Size = new global::System.Drawing.Size(29, 29);
            btnPrevious.TabIndex = 6;
            btnPrevious.UseVisualStyleBackColor = true;
            // 
            // btnNext
            // 
            btnNext.BackgroundImage = (global::System.Drawing.Image)resources.GetObject("btnNext.BackgroundImage");
            btnNext.BackgroundImageLayout = global::System.Windows.Forms.ImageLayout.Stretch;
            btnNext.Location = new global::System.Drawing.Point(598, 337);
            btnNext.Name = "btnNext";
            btnNext.Size = new global::System.Drawing.Size(29, 29);
            btnNext.TabIndex = 5;
            btnNext.UseVisualStyleBackColor = true;
            btnNext.Visible = false;
            // 
            // lblDesc
            // 
            lblDesc.Location = new global::System.Drawing.Point(633, 246);
            lblDesc.Name = "lblDesc";
            lblDesc.Size = new global::System.Drawing.Size(340, 65);
            lblDesc.TabIndex = 1;
            lblDesc.Text = "lblDesc";
            // 
            // grpVTP
            // 
            grpVTP.Controls.Add(pgrVTP);
            grpVTP.Controls.Add(cmbVTP);
            grpVTP.Location = new global::System.Drawing.Point(684, 41);
            grpVTP.Name = "grpVTP";
            grpVTP.Size = new global::System.Drawing.Size(387, 232);
            grpVTP.TabIndex = 8;
            grpVTP.TabStop = false;
            grpVTP.Text = "*frmProjectWizard_grpVTP";
            // 
            // pgrVTP
            // 
            pgrVTP.HelpVisible = false;
            pgrVTP.Location = new global::System.Drawing.Point(14, 46);
            pgrVTP.Name = "pgrVTP";
            pgrVTP.PropertySort = global::System.Windows.Forms.PropertySort.Alphabetical;
            pgrVTP.Size = new global::System.Drawing.Size(357, 153);
            pgrVTP.TabIndex = 1;
            pgrVTP.ToolbarVisible = false;
            // 
            // cmbVTP
            // 
            cmbVTP.DropDownHeight = 350;
            cmbVTP.DropDownStyle = global::System.Windows.Forms.ComboBoxStyle.DropDownList;
            cmbVTP.FormattingEnabled = true;
            cmbVTP.IntegralHeight = false;
            cmbVTP.Location = new global::System.Drawing.Point(14, 19);
            cmbVTP.Name = "cmbVTP";
            cmbVTP.Size = new global::System.Drawing.Size(357, 21);
            cmbVTP.TabIndex = 0;
            // 
            // grpChannel
            // 
            grpChannel.Controls.Add(pgrChannel);
            grpChannel.Controls.Add(cmbChannel);
            grpChannel.Location = new global::System.Drawing.Point(795, 326);
            grpChannel.Name = "grpChannel";
            grpChannel.Size = new global::System.Drawing.Size(387, 246);
            grpChannel.TabIndex = 9;
            grpChannel.TabStop = false;
            grpChannel.Text = "*frmProjectWizard_grpChannel";
            // 
            // pgrChannel
            // 
            pgrChannel.HelpBackColor = global::System.Drawing.Color.FromArgb(222, 222, 222);
            pgrChannel.LargeButtons = true;
            pgrChannel.LineColor = global::System.Drawing.Color.FromArgb(222, 222, 222);
            pgrChannel.Location = new global::System.Drawing.Point(14, 46);
            pgrChannel.Name = "pgrChannel";
            pgrChannel.PropertySort = global::System.Windows.Forms.PropertySort.NoSort;
            pgrChannel.Size = new global::System.Drawing.Size(357, 196);
            pgrChannel.TabIndex = 1;
            pgrChannel.ToolbarVisible = false;
            // 
            // cmbChannel
            // 
            cmbChannel.DropDownHeight = 350;
            cmbChannel.DropDownStyle = global::System.Windows.Forms.ComboBoxStyle.DropDownList;
            cmbChannel.FormattingEnabled = true;
            cmbChannel.IntegralHeight = false;
            cmbChannel.Location = new global::System.Drawing.Point(14, 19);
            cmbChannel.Name = "cmbChannel";
            cmbChannel.Size = new global::System.Drawing.Size(357, 21);
            cmbChannel.TabIndex = 0;
            // 
            // picInfo
            // 
            picInfo.BackgroundImage = (global::System.Drawing.Image)resources.GetObject("picInfo.BackgroundImage");
            picInfo.BackgroundImageLayout = global::System.Windows.Forms.ImageLayout.Stretch;
            picInfo.Location = new global::System.Drawing.Point(636, 210);
            picInfo.Name = "picInfo";
            picInfo.Size = new global::System.Drawing.Size(30, 30);
            picInfo.TabIndex = 10;
            picInfo.TabStop = false;
            // 
            // grpFieldStyle
            // 
            grpFieldStyle.Controls.Add(Button1);
            grpFieldStyle.Controls.Add(cmbStyle);
            grpFieldStyle.Location = new global::System.Drawing.Point(795, 581);
            grpFieldStyle.Name = "grpFieldStyle";
            grpFieldStyle.Size = new global::System.Drawing.Size(387, 62);
            grpFieldStyle.TabIndex = 9;
            grpFieldStyle.TabStop = false;
            grpFieldStyle.Text = "*frmProjectWizard_grpFieldStyle";
            // 
            // Button1
            // 
            Button1.Location = new global::System.Drawing.Point(352, 20);
            Button1.Name = "Button1";
            Button1.Size = new global::System.Drawing.Size(29, 20);
            Button1.TabIndex = 3;
            Button1.Text = "...";
            Button1.UseVisualStyleBackColor = true;
            // 
            // cmbStyle
            // 
            cmbStyle.DropDownHeight = 350;
            cmbStyle.DropDownStyle = global::System.Windows.Forms.ComboBoxStyle.DropDownList;
            cmbStyle.FormattingEnabled = true;
            cmbStyle.IntegralHeight = false;
            cmbStyle.Location = new global::System.Drawing.Point(14, 19);
            cmbStyle.Name = "cmbStyle";
            cmbStyle.Size = new global::System.Drawing.Size(332, 21);
            cmbStyle.TabIndex = 0;
            // 
            // rdbCALROZODotNetCompact
            // 
            rdbCALROZODotNetCompact.AutoSize = true;
            rdbCALROZODotNetCompact.Location = new global::System.Drawing.Point(17, 111);
            rdbCALROZODotNetCompact.Name = "rdbCALROZODotNetCompact";
            rdbCALROZODotNetCompact.Size = new global::System.Drawing.Size(133, 17);
            rdbCALROZODotNetCompact.TabIndex = 7;
            rdbCALROZODotNetCompact.Text = "*CALROZO_DotNetCompact";
            rdbCALROZODotNetCompact.UseVisualStyleBackColor = true;
            // 
            // frmProjectWizard
            // 
            AutoScaleDimensions = new global::System.Drawing.SizeF(6F, 13F);
            AutoScaleMode = global::System.Windows.Forms.AutoScaleMode.Font;
            BackColor = global::System.Drawing.Color.FromArgb(222, 222, 222);
            ClientSize = new global::System.Drawing.Size(1127, 667);
            Controls.Add(grpFieldStyle);
            Controls.Add(picInfo);
            Controls.Add(grpChannel);
            Controls.Add(grpVTP);
            Controls.Add(lblDesc);
            Controls.Add(btnPrevious);
            Controls.Add(btnNext);
            Controls.Add(btnCancel);
            Controls.Add(btnCreateProject);
            Controls.Add(grpStep4);
            Controls.Add(grpStep3);
            Controls.Add(grpStep2);
            Controls.Add(grpStep1);
            Controls.Add(grpOverview);
            FormBorderStyle = global::System.Windows.Forms.FormBorderStyle.FixedSingle;
            Icon = (global::System.Drawing.Icon)resources.GetObject("$this.Icon");
            KeyPreview = true;
            MaximizeBox = false;
            Name = "frmProjectWizard";
            ShowInTaskbar = false;
            StartPosition = global::System.Windows.Forms.FormStartPosition.CenterScreen;
            Text = "frmProjectWizard";
            grpOverview.ResumeLayout(false);
            grpOverview.PerformLayout();
            ((global::System.ComponentModel.ISupportInitialize)picStepFieldStyle).EndInit();
            ((global::System.ComponentModel.ISupportInitialize)picStepChannel).EndInit();
            ((global::System.ComponentModel.ISupportInitialize)picStepVTP).EndInit();
            ((global::System.ComponentModel.ISupportInitialize)picStep4).EndInit();
            ((global::System.ComponentModel.ISupportInitialize)picStep3).EndInit();
            ((global::System.ComponentModel.ISupportInitialize)picStep2).EndInit();
            ((global::System.ComponentModel.ISupportInitialize)picStep1).EndInit();
            grpStep1.ResumeLayout(false);
            grpStep1.PerformLayout();
            grpStep2.ResumeLayout(false);
            grpStep2.PerformLayout();
            grpStep3.ResumeLayout(false);
            grpStep3.PerformLayout();
            grpStep4.ResumeLayout(false);
            grpStep4.PerformLayout();
            grpVTP.ResumeLayout(false);
            grpChannel.ResumeLayout(false);
            ((global::System.ComponentModel.ISupportInitialize)picInfo).EndInit();
            grpFieldStyle.ResumeLayout(false);
            ResumeLayout(false);
        }

        /// <summary>
        /// Backing field for a control that has no event handlers; its setter only stores the
        /// value.
        /// </summary>
        private global::System.Windows.Forms.GroupBox _grpOverview;
        internal virtual global::System.Windows.Forms.GroupBox grpOverview
        {
            get
            {
                return _grpOverview;
            }

            // Synchronized makes the setter lock the form instance while it assigns.
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpOverview = value;
            }
        }

        private global::System.Windows.Forms.GroupBox _grpStep1;
        internal virtual global::System.Windows.Forms.GroupBox grpStep1
        {
            get
            {
                return _grpStep1;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpStep1 = value;
            }
        }

        private global::System.Windows.Forms.GroupBox _grpStep2;
        internal virtual global::System.Windows.Forms.GroupBox grpStep2
        {
            get
            {
                return _grpStep2;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpStep2 = value;
            }
        }

        private global::System.Windows.Forms.GroupBox _grpStep3;
        internal virtual global::System.Windows.Forms.GroupBox grpStep3
        {
            get
            {
                return _grpStep3;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpStep3 = value;
            }
        }

        private global::System.Windows.Forms.GroupBox _grpStep4;
        internal virtual global::System.Windows.Forms.GroupBox grpStep4
        {
            get
            {
                return _grpStep4;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpStep4 = value;
            }
        }

        private global::System.Windows.Forms.Button _btnCreateProject;
        /// <summary>
        /// This setter is the pattern for every control with events. It detaches the handler from
        /// the old control and attaches it to the new one, so reassigning the property never leaves
        /// two subscriptions or a subscription on a discarded control.
        /// </summary>
        internal virtual global::System.Windows.Forms.Button btnCreateProject
        {
            get
            {
                return _btnCreateProject;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                // A new delegate on the same method and target compares equal to the one added
                // earlier, so the -= below removes the earlier subscription.
                global::System.EventHandler handler = new global::System.EventHandler(btnCreateProject_Click);
                if (_btnCreateProject != null)
                {
                    _btnCreateProject.Click -= handler;
                }

                _btnCreateProject = value;
                if (_btnCreateProject != null)
                {
                    _btnCreateProject.Click += handler;
                }
            }
        }

        private global::System.Windows.Forms.Button _btnCancel;
        /// <summary>
        /// btnCancel also carries DialogResult.Cancel from the designer, so a click ends
        /// ShowDialog; btnCancel_Click calls Close as well.
        /// </summary>
        internal virtual global::System.Windows.Forms.Button btnCancel
        {
            get
            {
                return _btnCancel;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                global::System.EventHandler handler = new global::System.EventHandler(btnCancel_Click);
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

        private global::System.Windows.Forms.Button _btnNext;
        /// <summary>
        /// Starts hidden; setStep and several TextChanged/CheckedChanged handlers toggle its
        /// Visible state, so it appears only when the current step has an acceptable value.
        /// </summary>
        internal virtual global::System.Windows.Forms.Button btnNext
        {
            get
            {
                return _btnNext;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                global::System.EventHandler handler = new global::System.EventHandler(btnNext_Click);
                if (_btnNext != null)
                {
                    _btnNext.Click -= handler;
                }

                _btnNext = value;
                if (_btnNext != null)
                {
                    _btnNext.Click += handler;
                }
            }
        }

        private global::System.Windows.Forms.Button _btnPrevious;
        /// <summary>
        /// Hidden on step 1 by setStep and shown again from step 2 on.
        /// </summary>
        internal virtual global::System.Windows.Forms.Button btnPrevious
        {
            get
            {
                return _btnPrevious;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                global::System.EventHandler handler = new global::System.EventHandler(btnPrevious_Click);
                if (_btnPrevious != null)
                {
                    _btnPrevious.Click -= handler;
                }

                _btnPrevious = value;
                if (_btnPrevious != null)
                {
                    _btnPrevious.Click += handler;
                }
            }
        }

        private global::System.Windows.Forms.TextBox _txtProjectName;
        internal virtual global::System.Windows.Forms.TextBox txtProjectName
        {
            get
            {
                return _txtProjectName;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                // TextChanged keeps txtProjectDirectory in sync with the name, and KeyPress
                // filters out characters that are invalid in a folder name.
                global::System.EventHandler handler = new global::System.EventHandler(txtProjectName_TextChanged);
                global::System.Windows.Forms.KeyPressEventHandler handler1 = new global::System.Windows.Forms.KeyPressEventHandler(txtProjectName_KeyPress);
                if (_txtProjectName != null)
                {
                    _txtProjectName.TextChanged -= handler;
                    _txtProjectName.KeyPress -= handler1;
                }

                _txtProjectName = value;
                if (_txtProjectName != null)
                {
                    _txtProjectName.TextChanged += handler;
                    _txtProjectName.KeyPress += handler1;
                }
            }
        }

        private global::System.Windows.Forms.Button _btnProjectDirectory;
        internal virtual global::System.Windows.Forms.Button btnProjectDirectory
        {
            get
            {
                return _btnProjectDirectory;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                global::System.EventHandler handler = new global::System.EventHandler(btnProjectDirectory_Click);
                if (_btnProjectDirectory != null)
                {
                    _btnProjectDirectory.Click -= handler;
                }

                _btnProjectDirectory = value;
                if (_btnProjectDirectory != null)
                {
                    _btnProjectDirectory.Click += handler;
                }
            }
        }

        private global::System.Windows.Forms.TextBox _txtProjectDirectory;
        internal virtual global::System.Windows.Forms.TextBox txtProjectDirectory
        {
            get
            {
                return _txtProjectDirectory;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                // KeyPress filters path characters, and TextChanged toggles btnNext as the folder
                // text changes.
                global::System.Windows.Forms.KeyPressEventHandler handler = new global::System.Windows.Forms.KeyPressEventHandler(txtProjectDirectory_KeyPress);
                global::System.EventHandler handler1 = new global::System.EventHandler(txtProjectDirectory_TextChanged);
                if (_txtProjectDirectory != null)
                {
                    _txtProjectDirectory.KeyPress -= handler;
                    _txtProjectDirectory.TextChanged -= handler1;
                }

                _txtProjectDirectory = value;
                if (_txtProjectDirectory != null)
                {
                    _txtProjectDirectory.KeyPress += handler;
                    _txtProjectDirectory.TextChanged += handler1;
                }
            }
        }

        private global::System.Windows.Forms.TextBox _txtFormatHeight;
        internal virtual global::System.Windows.Forms.TextBox txtFormatHeight
        {
            get
            {
                return _txtFormatHeight;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                // Only digits and backspace get through; MaxLength 4 from the designer caps typed
                // values at 9999.
                global::System.Windows.Forms.KeyPressEventHandler handler = new global::System.Windows.Forms.KeyPressEventHandler(txtFormatHeight_KeyPress);
                if (_txtFormatHeight != null)
                {
                    _txtFormatHeight.KeyPress -= handler;
                }

                _txtFormatHeight = value;
                if (_txtFormatHeight != null)
                {
                    _txtFormatHeight.KeyPress += handler;
                }
            }
        }

        private global::System.Windows.Forms.TextBox _txtFormatWidth;
        internal virtual global::System.Windows.Forms.TextBox txtFormatWidth
        {
            get
            {
                return _txtFormatWidth;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                global::System.Windows.Forms.KeyPressEventHandler handler = new global::System.Windows.Forms.KeyPressEventHandler(txtFormatWidth_KeyPress);
                if (_txtFormatWidth != null)
                {
                    _txtFormatWidth.KeyPress -= handler;
                }

                _txtFormatWidth = value;
                if (_txtFormatWidth != null)
                {
                    _txtFormatWidth.KeyPress += handler;
                }
            }
        }

        private global::System.Windows.Forms.ListBox _lstFormat;
        internal virtual global::System.Windows.Forms.ListBox lstFormat
        {
            get
            {
                return _lstFormat;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                // Picking any list entry switches the format choice to the standard option.
                global::System.EventHandler handler = new global::System.EventHandler(lstFormat_SelectedIndexChanged);
                if (_lstFormat != null)
                {
                    _lstFormat.SelectedIndexChanged -= handler;
                }

                _lstFormat = value;
                if (_lstFormat != null)
                {
                    _lstFormat.SelectedIndexChanged += handler;
                }
            }
        }

        private global::System.Windows.Forms.RadioButton _rdbFormatUser;
        internal virtual global::System.Windows.Forms.RadioButton rdbFormatUser
        {
            get
            {
                return _rdbFormatUser;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                // Checking or unchecking the custom format shows btnNext.
                global::System.EventHandler handler = new global::System.EventHandler(rdbFormatUser_CheckedChanged);
                if (_rdbFormatUser != null)
                {
                    _rdbFormatUser.CheckedChanged -= handler;
                }

                _rdbFormatUser = value;
                if (_rdbFormatUser != null)
                {
                    _rdbFormatUser.CheckedChanged += handler;
                }
            }
        }

        private global::System.Windows.Forms.RadioButton _rdbFormatStandard;
        internal virtual global::System.Windows.Forms.RadioButton rdbFormatStandard
        {
            get
            {
                return _rdbFormatStandard;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                // Checking the standard format selects the first list entry when none is selected
                // yet.
                global::System.EventHandler handler = new global::System.EventHandler(rdbFormatStandard_CheckedChanged);
                if (_rdbFormatStandard != null)
                {
                    _rdbFormatStandard.CheckedChanged -= handler;
                }

                _rdbFormatStandard = value;
                if (_rdbFormatStandard != null)
                {
                    _rdbFormatStandard.CheckedChanged += handler;
                }
            }
        }

        private global::System.Windows.Forms.PictureBox _picStep4;
        internal virtual global::System.Windows.Forms.PictureBox picStep4
        {
            get
            {
                return _picStep4;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _picStep4 = value;
            }
        }

        private global::System.Windows.Forms.PictureBox _picStep3;
        internal virtual global::System.Windows.Forms.PictureBox picStep3
        {
            get
            {
                return _picStep3;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _picStep3 = value;
            }
        }

        private global::System.Windows.Forms.PictureBox _picStep2;
        internal virtual global::System.Windows.Forms.PictureBox picStep2
        {
            get
            {
                return _picStep2;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _picStep2 = value;
            }
        }

        private global::System.Windows.Forms.PictureBox _picStep1;
        internal virtual global::System.Windows.Forms.PictureBox picStep1
        {
            get
            {
                return _picStep1;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _picStep1 = value;
            }
        }

        private global::System.Windows.Forms.Label _lblStep4;
        internal virtual global::System.Windows.Forms.Label lblStep4
        {
            get
            {
                return _lblStep4;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _lblStep4 = value;
            }
        }

        private global::System.Windows.Forms.Label _lblStep3;
        internal virtual global::System.Windows.Forms.Label lblStep3
        {
            get
            {
                return _lblStep3;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _lblStep3 = value;
            }
        }

        private global::System.Windows.Forms.Label _lblStep2;
        internal virtual global::System.Windows.Forms.Label lblStep2
        {
            get
            {
                return _lblStep2;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _lblStep2 = value;
            }
        }

        private global::System.Windows.Forms.Label _lblStep1;
        internal virtual global::System.Windows.Forms.Label lblStep1
        {
            get
            {
                return _lblStep1;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _lblStep1 = value;
            }
        }

        private global::System.Windows.Forms.FolderBrowserDialog _fbdProjectDirectory;
        internal virtual global::System.Windows.Forms.FolderBrowserDialog fbdProjectDirectory
        {
            get
            {
                return _fbdProjectDirectory;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _fbdProjectDirectory = value;
            }
        }

        private global::System.Windows.Forms.Label _Label1;
        internal virtual global::System.Windows.Forms.Label Label1
        {
            get
            {
                return _Label1;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _Label1 = value;
            }
        }

        private global::System.Windows.Forms.RadioButton _rdbCALROZODotNet;
        internal virtual global::System.Windows.Forms.RadioButton rdbCALROZODotNet
        {
            get
            {
                return _rdbCALROZODotNet;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                // Of the five edition radio buttons, this is the only one whose setter attaches a
                // handler; the others have plain setters.
                global::System.EventHandler handler = new global::System.EventHandler(rdbCALROZODotNet_CheckedChanged);
                if (_rdbCALROZODotNet != null)
                {
                    _rdbCALROZODotNet.CheckedChanged -= handler;
                }

                _rdbCALROZODotNet = value;
                if (_rdbCALROZODotNet != null)
                {
                    _rdbCALROZODotNet.CheckedChanged += handler;
                }
            }
        }

        private global::System.Windows.Forms.Label _lblDesc;
        internal virtual global::System.Windows.Forms.Label lblDesc
        {
            get
            {
                return _lblDesc;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _lblDesc = value;
            }
        }

        private global::System.Windows.Forms.GroupBox _grpVTP;
        internal virtual global::System.Windows.Forms.GroupBox grpVTP
        {
            get
            {
                return _grpVTP;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpVTP = value;
            }
        }

        private global::System.Windows.Forms.PropertyGrid _pgrVTP;
        internal virtual global::System.Windows.Forms.PropertyGrid pgrVTP
        {
            get
            {
                return _pgrVTP;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _pgrVTP = value;
            }
        }

        private global::System.Windows.Forms.ComboBox _cmbVTP;
        internal virtual global::System.Windows.Forms.ComboBox cmbVTP
        {
            get
            {
                return _cmbVTP;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                // The target-system choice relays out the overview rows and fills or clears
                // pgrVTP; see cmbVTP_SelectedIndexChanged.
                global::System.EventHandler handler = new global::System.EventHandler(cmbVTP_SelectedIndexChanged);
                if (_cmbVTP != null)
                {
                    _cmbVTP.SelectedIndexChanged -= handler;
                }

                _cmbVTP = value;
                if (_cmbVTP != null)
                {
                    _cmbVTP.SelectedIndexChanged += handler;
                }
            }
        }

        private global::System.Windows.Forms.PictureBox _picStepVTP;
        internal virtual global::System.Windows.Forms.PictureBox picStepVTP
        {
            get
            {
                return _picStepVTP;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _picStepVTP = value;
            }
        }

        private global::System.Windows.Forms.Label _lblStepVTP;
        internal virtual global::System.Windows.Forms.Label lblStepVTP
        {
            get
            {
                return _lblStepVTP;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _lblStepVTP = value;
            }
        }

        private global::System.Windows.Forms.GroupBox _grpChannel;
        internal virtual global::System.Windows.Forms.GroupBox grpChannel
        {
            get
            {
                return _grpChannel;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpChannel = value;
            }
        }

        private global::System.Windows.Forms.PropertyGrid _pgrChannel;
        internal virtual global::System.Windows.Forms.PropertyGrid pgrChannel
        {
            get
            {
                return _pgrChannel;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                // Lets the baud rate be reset when the transmission protocol of certain channel
                // types changes.
                global::System.Windows.Forms.PropertyValueChangedEventHandler handler = new global::System.Windows.Forms.PropertyValueChangedEventHandler(pgrChannel_PropertyValueChanged);
                if (_pgrChannel != null)
                {
                    _pgrChannel.PropertyValueChanged -= handler;
                }

                _pgrChannel = value;
                if (_pgrChannel != null)
                {
                    _pgrChannel.PropertyValueChanged += handler;
                }
            }
        }

        private global::System.Windows.Forms.ComboBox _cmbChannel;
        internal virtual global::System.Windows.Forms.ComboBox cmbChannel
        {
            get
            {
                return _cmbChannel;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                // Each selection builds a fresh Channel with default values and shows it in
                // pgrChannel.
                global::System.EventHandler handler = new global::System.EventHandler(cmbChannel_SelectedIndexChanged);
                if (_cmbChannel != null)
                {
                    _cmbChannel.SelectedIndexChanged -= handler;
                }

                _cmbChannel = value;
                if (_cmbChannel != null)
                {
                    _cmbChannel.SelectedIndexChanged += handler;
                }
            }
        }

        private global::System.Windows.Forms.PictureBox _picStepChannel;
        internal virtual global::System.Windows.Forms.PictureBox picStepChannel
        {
            get
            {
                return _picStepChannel;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _picStepChannel = value;
            }
        }

        private global::System.Windows.Forms.Label _lblStepChannel;
        internal virtual global::System.Windows.Forms.Label lblStepChannel
        {
            get
            {
                return _lblStepChannel;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _lblStepChannel = value;
            }
        }

        private global::System.Windows.Forms.PictureBox _picInfo;
        internal virtual global::System.Windows.Forms.PictureBox picInfo
        {
            get
            {
                return _picInfo;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _picInfo = value;
            }
        }

        private global::System.Windows.Forms.RadioButton _rdbCALROZODotNetPRO;
        /// <summary>
        /// Checked by default in the designer, so the edition step starts with this choice;
        /// saveProjectInfo and loadDRANETRAList read it directly.
        /// </summary>
        internal virtual global::System.Windows.Forms.RadioButton rdbCALROZODotNetPRO
        {
            get
            {
                return _rdbCALROZODotNetPRO;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _rdbCALROZODotNetPRO = value;
            }
        }

        private global::System.Windows.Forms.RadioButton _rdbCALROZODotNetCompactPlus;
        internal virtual global::System.Windows.Forms.RadioButton rdbCALROZODotNetCompactPlus
        {
            get
            {
                return _rdbCALROZODotNetCompactPlus;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _rdbCALROZODotNetCompactPlus = value;
            }
        }

        private global::System.Windows.Forms.RadioButton _rdbCALROZODotNetServer;
        internal virtual global::System.Windows.Forms.RadioButton rdbCALROZODotNetServer
        {
            get
            {
                return _rdbCALROZODotNetServer;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _rdbCALROZODotNetServer = value;
            }
        }

        private global::System.Windows.Forms.GroupBox _grpFieldStyle;
        internal virtual global::System.Windows.Forms.GroupBox grpFieldStyle
        {
            get
            {
                return _grpFieldStyle;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpFieldStyle = value;
            }
        }

        private global::System.Windows.Forms.Button _Button1;
        internal virtual global::System.Windows.Forms.Button Button1
        {
            get
            {
                return _Button1;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                // Opens the style dialog and selects the matching entry in cmbStyle; see
                // Button1_Click.
                global::System.EventHandler handler = new global::System.EventHandler(Button1_Click);
                if (_Button1 != null)
                {
                    _Button1.Click -= handler;
                }

                _Button1 = value;
                if (_Button1 != null)
                {
                    _Button1.Click += handler;
                }
            }
        }

        private global::System.Windows.Forms.ComboBox _cmbStyle;
        internal virtual global::System.Windows.Forms.ComboBox cmbStyle
        {
            get
            {
                return _cmbStyle;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _cmbStyle = value;
            }
        }

        private global::System.Windows.Forms.PictureBox _picStepFieldStyle;
        internal virtual global::System.Windows.Forms.PictureBox picStepFieldStyle
        {
            get
            {
                return _picStepFieldStyle;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _picStepFieldStyle = value;
            }
        }

        private global::System.Windows.Forms.Label _lblStepFieldStyle;
        internal virtual global::System.Windows.Forms.Label lblStepFieldStyle
        {
            get
            {
                return _lblStepFieldStyle;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _lblStepFieldStyle = value;
            }
        }

        private global::System.Windows.Forms.RadioButton _rdbCALROZODotNetCompact;
        internal virtual global::System.Windows.Forms.RadioButton rdbCALROZODotNetCompact
        {
            get
            {
                return _rdbCALROZODotNetCompact;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _rdbCALROZODotNetCompact = value;
            }
        }


        /// <summary>
        /// Current wizard step, from 1 to 7 once Load has called setStep(1); 0 before that. setStep
        /// writes it first, and the key and button handlers branch on it.
        /// </summary>
        private int currentStep;
        /// <summary>
        /// Channel last built by cmbChannel_SelectedIndexChanged and shown in pgrChannel;
        /// pgrChannel_PropertyValueChanged edits it. It is null until a channel is selected.
        /// </summary>
        private Channel kanal;

        /// <summary>
        /// Pairs with the LoadFormState call in Load, using the same empty key.
        /// </summary>
        private void frmProjectWizard_FormClosing(object sender, global::System.Windows.Forms.FormClosingEventArgs e)
        {
            GlobalFile.SaveFormState(this, "");
        }

        /// <summary>
        /// Lets Enter or F2 act as the Next button, and on the last step either as a grid edit key
        /// or as Create.
        /// </summary>
        private void frmProjectWizard_KeyDown(object sender, global::System.Windows.Forms.KeyEventArgs e)
        {
            if ((e.KeyCode == global::System.Windows.Forms.Keys.Return) | (e.KeyCode == global::System.Windows.Forms.Keys.F2))
            {
                // On step 7 with focus inside the channel property grid (not on the combo box or
                // any of the four buttons), the key starts editing the selected property instead
                // of creating the project.
                if (currentStep == 7 && cmbChannel.Focused == false && btnCancel.Focused == false && btnCreateProject.Focused == false && btnNext.Focused == false && btnPrevious.Focused == false)
                {
                    EditOnEnterOrF2();
                    e.Handled = true;
                }
                else
                {
                    // The cases are step numbers minus one and match btnNext_Click. On the name
                    // and folder steps the text must also be non-empty, because the key works even
                    // while btnNext is hidden.
                    switch (currentStep - 1)
                    {
                        case 0:
                            {
                                if (Conversions.ToDouble(txtProjectName.Text == string.Empty) == 0)
                                {
                                    picStep1.BackgroundImage = global::ValvoTra.My.Resources.Resources.button_ok;
                                    setStep(currentStep + 1);
                                }
                                else
                                {
                                }

                                break;
                            }

                        case 1:
                            {
                                // An empty folder leaves the wizard on step 2 without a message.
                                if (Conversions.ToDouble(txtProjectDirectory.Text == string.Empty) == 0)
                                {
                                    // An existing folder is refused, so a new project never goes
                                    // into a folder that already exists.
                                    if (ProjectAlreadyExists() == false)
                                    {
                                        picStep2.BackgroundImage = global::ValvoTra.My.Resources.Resources.button_ok;
                                        setStep(currentStep + 1);
                                    }
                                    else
                                    {
                                        Interaction.MsgBox(GlobalFile.Language.GetString("*ProjectAlreadyExistsNotification"), MsgBoxStyle.Information);
                                    }
                                }
                                else
                                {
                                }

                                break;
                            }

                        case 2:
                            {
                                if (cmbVTP.SelectedItem != null)
                                {
                                    // CompareString returns 0 on an exact, case-sensitive match
                                    // with the localized user-defined entry. That entry leads to
                                    // the resolution step 4, and any real target jumps straight to
                                    // the field style step 6.
                                    if (Conversions.ToDouble(Operators.CompareString(cmbVTP.SelectedItem.ToString(), GlobalFile.Language.GetString("*frmProjectWizard_userdefined"), false)) == 0)
                                    {
                                        setStep(4);
                                    }
                                    else
                                    {
                                        setStep(6);
                                    }

                                    // Set after setStep, which touches picStepVTP only when it
                                    // enters step 3, so the done mark stays.
                                    picStepVTP.BackgroundImage = global::ValvoTra.My.Resources.Resources.button_ok;
                                }
                                else
                                {
                                }

                                break;
                            }

                        case 3:
                            {
                                // Resolution step to edition step; the radio buttons always hold a
                                // choice, so no check is needed.
                                setStep(5);
                                picStep3.BackgroundImage = global::ValvoTra.My.Resources.Resources.button_ok;
                                break;
                            }

                        case 4:
                            {
                                // Edition step to field style step.
                                setStep(6);
                                picStep4.BackgroundImage = global::ValvoTra.My.Resources.Resources.button_ok;
                                break;
                            }

                        case 5:
                            {
                                // Field style step to channel step; cmbStyle always has its
                                // default entry selected by loadStyles.
                                setStep(7);
                                picStepFieldStyle.BackgroundImage = global::ValvoTra.My.Resources.Resources.button_ok;
                                break;
                            }

                        case 6:
                            {
                                // With no channel in the list (for example when none matches the
                                // chosen edition), Enter does nothing on the last step.
                                if (cmbChannel.SelectedIndex != -1)
                                {
                                    createProject();
                                }

                                break;
                            }
                    }

                    // Marks every Enter/F2 handled on this path, even when the step did not
                    // change.
                    e.Handled = true;
                }
            }
        }

        private void frmProjectWizard_KeyPress(object sender, global::System.Windows.Forms.KeyPressEventArgs e)
        {
            // 27 is the Escape character; Close raises FormClosing, so the form state is still
            // saved.
            if (e.KeyChar == 27)
            {
                Close();
            }
        }

        /// <summary>
        /// True only when the folder currently in txtProjectDirectory already exists; an empty or
        /// invalid path gives false.
        /// </summary>
        private bool ProjectAlreadyExists()
        {
            if (global::System.IO.Directory.Exists(txtProjectDirectory.Text))
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// F1 is caught on key release and opens the help topic for this form through
        /// GlobalFile.CallHelp.
        /// </summary>
        private void frmProjectWizard_KeyUp(object sender, global::System.Windows.Forms.KeyEventArgs e)
        {
            if (e.KeyCode == global::System.Windows.Forms.Keys.F1)
            {
                GlobalFile.CallHelp(this, 1210);
            }
        }

        private void frmProjectWizard_Load(object sender, global::System.EventArgs e)
        {
            // Restores the saved form state before the size is forced below.
            GlobalFile.LoadFormState(this, "");
            Text = GlobalFile.Language.GetString("*frmProjectWizard");
            // Translates the text of each top-level control and its direct children. Every control
            // whose text starts with '*' in the designer sits at most two levels deep, so two
            // loops reach all of them.
            foreach (global::System.Windows.Forms.Control ctrl in Controls)
            {
                ctrl.Text = GlobalFile.Language.GetString(ctrl.Text);
                foreach (global::System.Windows.Forms.Control ctrl2 in ctrl.Controls)
                    ctrl2.Text = GlobalFile.Language.GetString(ctrl2.Text);
            }

            // Overrides any restored size and crops the dialog to the overview column plus the
            // shared step area.
            Width = 647;
            Height = 408;
            // The custom resolution starts at the primary screen size, e.g. 1920 and 1080 for a
            // 1920x1080 display.
            txtFormatWidth.Text = global::System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width.ToString();
            txtFormatHeight.Text = global::System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height.ToString();
            lstFormat.Items.Clear();
            // Clear first so the list holds exactly the entries of BildAuflösungen.
            lstFormat.Items.AddRange(GlobalFile.BildAuflösungen);
            // Moves the info icon and description from their design spot to just under the step
            // area, inside the cropped window.
            picInfo.Left = 246;
            picInfo.Top = 255;
            lblDesc.Left = 276;
            lblDesc.Top = 255;
            // The description sits over the region the step groups use, so it is brought to the
            // front to stay visible.
            lblDesc.BringToFront();
            loadStyles(GlobalFile.StyleDirectory);
            // loadVTP always adds the user-defined entry first, so index 0 exists for the next
            // line.
            loadVTP();
            // Selecting the user-defined entry raises cmbVTP_SelectedIndexChanged, which lays out
            // the overview rows with the resolution and edition steps visible.
            cmbVTP.SelectedIndex = 0;
            // Shows the name step last, once every list it may read has been filled.
            setStep(1);
        }

        /// <summary>
        /// Shows step nr (1 to 7). Each case puts its group at (240,10) with size 387x322, hides
        /// the other six, bolds its overview label, sets the arrow image on its row, loads the
        /// localized description and sets btnNext's visibility. Any other nr only updates
        /// currentStep.
        /// </summary>
        private void setStep(int nr)
        {
            // Stored before any control changes, so handlers fired by this method see the new
            // step.
            currentStep = nr;
            switch (nr - 1)
            {
                case 0:
                    {
                        grpStep1.Location = new global::System.Drawing.Point(240, 10);
                        grpStep1.Size = new global::System.Drawing.Size(387, 322);
                        grpStep1.Visible = true;
                        grpStep2.Visible = false;
                        grpStep3.Visible = false;
                        grpStep4.Visible = false;
                        grpVTP.Visible = false;
                        grpChannel.Visible = false;
                        grpFieldStyle.Visible = false;
                        picStep1.BackgroundImage = global::ValvoTra.My.Resources.Resources.button_rechts;
                        // There is nothing before step 1.
                        btnPrevious.Visible = false;
                        // The later lines build regular fonts from this now-bold font; passing
                        // FontStyle.Regular still makes them regular.
                        lblStep1.Font = new global::System.Drawing.Font(lblStep1.Font, global::System.Drawing.FontStyle.Bold);
                        lblStep2.Font = new global::System.Drawing.Font(lblStep1.Font, global::System.Drawing.FontStyle.Regular);
                        lblStep3.Font = new global::System.Drawing.Font(lblStep1.Font, global::System.Drawing.FontStyle.Regular);
                        lblStep4.Font = new global::System.Drawing.Font(lblStep1.Font, global::System.Drawing.FontStyle.Regular);
                        lblStepChannel.Font = new global::System.Drawing.Font(lblStepChannel.Font, global::System.Drawing.FontStyle.Regular);
                        lblStepVTP.Font = new global::System.Drawing.Font(lblStepVTP.Font, global::System.Drawing.FontStyle.Regular);
                        lblStepFieldStyle.Font = new global::System.Drawing.Font(lblStepFieldStyle.Font, global::System.Drawing.FontStyle.Regular);
                        lblDesc.Text = GlobalFile.Language.GetString("*frmProjectWizard_desc_Projektname");
                        // TrimEnd with an empty char array trims white space, so a name of only
                        // spaces counts as empty.
                        if (txtProjectName.Text.TrimEnd(new char[] { }).Length > 0)
                        {
                            btnNext.Visible = true;
                        }
                        else
                        {
                            btnNext.Visible = false;
                        }

                        break;
                    }

                case 1:
                    {
                        grpStep2.Location = new global::System.Drawing.Point(240, 10);
                        grpStep2.Size = new global::System.Drawing.Size(387, 322);
                        grpStep2.Visible = true;
                        grpStep1.Visible = false;
                        grpStep3.Visible = false;
                        grpStep4.Visible = false;
                        grpVTP.Visible = false;
                        grpChannel.Visible = false;
                        grpFieldStyle.Visible = false;
                        // Puts the caret in the folder box so the user can type or press Enter at
                        // once.
                        txtProjectDirectory.Focus();
                        picStep2.BackgroundImage = global::ValvoTra.My.Resources.Resources.button_rechts;
                        btnPrevious.Visible = true;
                        lblStep2.Font = new global::System.Drawing.Font(lblStep2.Font, global::System.Drawing.FontStyle.Bold);
                        lblStep1.Font = new global::System.Drawing.Font(lblStep1.Font, global::System.Drawing.FontStyle.Regular);
                        lblStep3.Font = new global::System.Drawing.Font(lblStep1.Font, global::System.Drawing.FontStyle.Regular);
                        lblStep4.Font = new global::System.Drawing.Font(lblStep1.Font, global::System.Drawing.FontStyle.Regular);
                        lblStepChannel.Font = new global::System.Drawing.Font(lblStepChannel.Font, global::System.Drawing.FontStyle.Regular);
                        lblStepVTP.Font = new global::System.Drawing.Font(lblStepVTP.Font, global::System.Drawing.FontStyle.Regular);
                        lblStepFieldStyle.Font = new global::System.Drawing.Font(lblStepFieldStyle.Font, global::System.Drawing.FontStyle.Regular);
                        lblDesc.Text = GlobalFile.Language.GetString("*frmProjectWizard_desc_ProjektVerzeichnis");
                        // When the folder is empty, btnNext keeps whatever visibility it had;
                        // txtProjectDirectory_TextChanged updates it as soon as the text changes.
                        if (txtProjectDirectory.Text.TrimEnd(new char[] { }).Length > 0)
                        {
                            btnNext.Visible = true;
                        }
                        else
                        {
                        }

                        break;
                    }

                case 2:
                    {
                        // Step 3 shows the target-system group.
                        grpVTP.Location = new global::System.Drawing.Point(240, 10);
                        grpVTP.Size = new global::System.Drawing.Size(387, 322);
                        grpVTP.Visible = true;
                        grpStep2.Visible = false;
                        grpStep1.Visible = false;
                        grpStep3.Visible = false;
                        grpStep4.Visible = false;
                        grpVTP.Visible = true;
                        grpChannel.Visible = false;
                        grpFieldStyle.Visible = false;
                        picStepVTP.BackgroundImage = global::ValvoTra.My.Resources.Resources.button_rechts;
                        lblStepVTP.Font = new global::System.Drawing.Font(lblStepVTP.Font, global::System.Drawing.FontStyle.Bold);
                        lblStep3.Font = new global::System.Drawing.Font(lblStep3.Font, global::System.Drawing.FontStyle.Regular);
                        lblStep2.Font = new global::System.Drawing.Font(lblStep1.Font, global::System.Drawing.FontStyle.Regular);
                        lblStep1.Font = new global::System.Drawing.Font(lblStep1.Font, global::System.Drawing.FontStyle.Regular);
                        lblStep4.Font = new global::System.Drawing.Font(lblStep1.Font, global::System.Drawing.FontStyle.Regular);
                        lblStepChannel.Font = new global::System.Drawing.Font(lblStepChannel.Font, global::System.Drawing.FontStyle.Regular);
                        lblStepVTP.Font = new global::System.Drawing.Font(lblStepVTP.Font, global::System.Drawing.FontStyle.Bold);
                        lblStepFieldStyle.Font = new global::System.Drawing.Font(lblStepFieldStyle.Font, global::System.Drawing.FontStyle.Regular);
                        lblDesc.Text = GlobalFile.Language.GetString("*frmProjectWizard_desc_Zielsystem");
                        // Next is offered only when a target is selected; after Load the
                        // user-defined entry is selected.
                        if (cmbVTP.SelectedItem != null)
                        {
                            btnNext.Visible = true;
                        }
                        else
                        {
                            btnNext.Visible = false;
                        }

                        // Keeps the project name equal to the last folder segment. For example,
                        // C:\Data\Projekte\Line2 sets the name to Line2. That assignment fires
                        // txtProjectName_TextChanged, which rebuilds txtProjectDirectory under the
                        // default project folder, so the folder from step 2 is put back afterwards.
                        try
                        {
                            // DirectoryInfo throws for an empty or malformed path, which ends up
                            // in the catch below with a message and a log entry.
                            var projectinfo = new global::System.IO.DirectoryInfo(txtProjectDirectory.Text);
                            // Ordinal, case-sensitive comparison, so "line2" and "Line2" count as
                            // different and trigger the resync.
                            if (object.Equals(projectinfo.Name, txtProjectName.Text) == false)
                            {
                                string chosenDirectory = txtProjectDirectory.Text;
                                txtProjectName.Text = projectinfo.Name;
                                txtProjectDirectory.Text = chosenDirectory;
                            }
                        }
                        catch (global::System.Exception ex)
                        {
                            global::Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(ex);
                            global::System.Exception ex2 = ex;
                            // Shows the full exception text to the user and then writes it to the
                            // error log.
                            Interaction.MsgBox(ex2.ToString(), MsgBoxStyle.OkOnly);
                            GlobalFile.WriteToErrorLog(ex2.ToString());
                            global::Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
                        }

                        break;
                    }

                case 3:
                    {
                        // Step 4, reached only for the user-defined target, shows the resolution
                        // group.
                        grpStep3.Location = new global::System.Drawing.Point(240, 10);
                        grpStep3.Size = new global::System.Drawing.Size(387, 322);
                        grpStep3.Visible = true;
                        grpStep2.Visible = false;
                        grpStep1.Visible = false;
                        grpStep4.Visible = false;
                        grpVTP.Visible = false;
                        grpChannel.Visible = false;
                        grpFieldStyle.Visible = false;
                        picStep3.BackgroundImage = global::ValvoTra.My.Resources.Resources.button_rechts;
                        lblStep3.Font = new global::System.Drawing.Font(lblStep3.Font, global::System.Drawing.FontStyle.Bold);
                        lblStep2.Font = new global::System.Drawing.Font(lblStep1.Font, global::System.Drawing.FontStyle.Regular);
                        lblStep1.Font = new global::System.Drawing.Font(lblStep1.Font, global::System.Drawing.FontStyle.Regular);
                        lblStep4.Font = new global::System.Drawing.Font(lblStep1.Font, global::System.Drawing.FontStyle.Regular);
                        lblStepChannel.Font = new global::System.Drawing.Font(lblStepChannel.Font, global::System.Drawing.FontStyle.Regular);
                        lblStepVTP.Font = new global::System.Drawing.Font(lblStepVTP.Font, global::System.Drawing.FontStyle.Regular);
                        lblStepFieldStyle.Font = new global::System.Drawing.Font(lblStepFieldStyle.Font, global::System.Drawing.FontStyle.Regular);
                        lblDesc.Text = GlobalFile.Language.GetString("*frmProjectWizard_desc_StandardAuflösung");
                        // The designer checks rdbFormatUser, and radio buttons cannot be unchecked
                        // by the user, so in practice this branch shows btnNext.
                        if (rdbFormatStandard.Checked | rdbFormatUser.Checked)
                        {
                            btnNext.Visible = true;
                        }
                        else
                        {
                            btnNext.Visible = false;
                        }

                        break;
                    }

                case 4:
                    {
                        // Step 5 shows the edition group; an edition is always checked, so btnNext
                        // is always shown.
                        grpStep4.Location = new global::System.Drawing.Point(240, 10);
                        grpStep4.Size = new global::System.Drawing.Size(387, 322);
                        grpStep4.Visible = true;
                        grpStep2.Visible = false;
                        grpStep3.Visible = false;
                        grpStep1.Visible = false;
                        grpVTP.Visible = false;
                        grpChannel.Visible = false;
                        grpFieldStyle.Visible = false;
                        lblStep4.Font = new global::System.Drawing.Font(lblStep4.Font, global::System.Drawing.FontStyle.Bold);
                        lblStep2.Font = new global::System.Drawing.Font(lblStep1.Font, global::System.Drawing.FontStyle.Regular);
                        lblStep3.Font = new global::System.Drawing.Font(lblStep1.Font, global::System.Drawing.FontStyle.Regular);
                        lblStep1.Font = new global::System.Drawing.Font(lblStep1.Font, global::System.Drawing.FontStyle.Regular);
                        lblStepChannel.Font = new global::System.Drawing.Font(lblStepChannel.Font, global::System.Drawing.FontStyle.Regular);
                        lblStepVTP.Font = new global::System.Drawing.Font(lblStepVTP.Font, global::System.Drawing.FontStyle.Regular);
                        lblStepFieldStyle.Font = new global::System.Drawing.Font(lblStepFieldStyle.Font, global::System.Drawing.FontStyle.Regular);
                        lblDesc.Text = GlobalFile.Language.GetString("*frmProjectWizard_desc_Laufzeitsystem");
                        picStep4.BackgroundImage = global::ValvoTra.My.Resources.Resources.button_rechts;
                        btnNext.Visible = true;
                        break;
                    }

                case 5:
                    {
                        // Step 6 shows the field style group; cmbStyle always has an entry, so
                        // btnNext is always shown.
                        grpFieldStyle.Location = new global::System.Drawing.Point(240, 10);
                        grpFieldStyle.Size = new global::System.Drawing.Size(387, 322);
                        grpFieldStyle.Visible = true;
                        grpStep2.Visible = false;
                        grpStep3.Visible = false;
                        grpStep1.Visible = false;
                        grpStep4.Visible = false;
                        grpVTP.Visible = false;
                        grpChannel.Visible = false;
                        lblStepFieldStyle.Font = new global::System.Drawing.Font(lblStepFieldStyle.Font, global::System.Drawing.FontStyle.Bold);
                        lblStep4.Font = new global::System.Drawing.Font(lblStep4.Font, global::System.Drawing.FontStyle.Regular);
                        lblStep2.Font = new global::System.Drawing.Font(lblStep1.Font, global::System.Drawing.FontStyle.Regular);
                        lblStep3.Font = new global::System.Drawing.Font(lblStep1.Font, global::System.Drawing.FontStyle.Regular);
                        lblStep1.Font = new global::System.Drawing.Font(lblStep1.Font, global::System.Drawing.FontStyle.Regular);
                        lblStepChannel.Font = new global::System.Drawing.Font(lblStepChannel.Font, global::System.Drawing.FontStyle.Regular);
                        lblStepVTP.Font = new global::System.Drawing.Font(lblStepVTP.Font, global::System.Drawing.FontStyle.Regular);
                        lblDesc.Text = GlobalFile.Language.GetString("*frmProjectWizard_desc_FieldStyle");
                        picStepFieldStyle.BackgroundImage = global::ValvoTra.My.Resources.Resources.button_rechts;
                        btnNext.Visible = true;
                        break;
                    }

                case 6:
                    {
                        // The channel list is rebuilt every time step 7 is entered, so it matches
                        // the current target or edition.
                        loadDRANETRAList();
                        if (cmbChannel.Items.Count > 0)
                        {
                            // Selecting the first channel raises cmbChannel_SelectedIndexChanged,
                            // which creates kanal and fills pgrChannel.
                            cmbChannel.SelectedIndex = 0;
                        }

                        grpChannel.Location = new global::System.Drawing.Point(240, 10);
                        grpChannel.Size = new global::System.Drawing.Size(387, 322);
                        grpChannel.Visible = true;
                        grpStep2.Visible = false;
                        grpStep3.Visible = false;
                        grpStep4.Visible = false;
                        grpStep1.Visible = false;
                        grpVTP.Visible = false;
                        grpFieldStyle.Visible = false;
                        lblStep4.Font = new global::System.Drawing.Font(lblStep4.Font, global::System.Drawing.FontStyle.Regular);
                        lblStep2.Font = new global::System.Drawing.Font(lblStep1.Font, global::System.Drawing.FontStyle.Regular);
                        lblStep3.Font = new global::System.Drawing.Font(lblStep1.Font, global::System.Drawing.FontStyle.Regular);
                        lblStep1.Font = new global::System.Drawing.Font(lblStep1.Font, global::System.Drawing.FontStyle.Regular);
                        lblStepChannel.Font = new global::System.Drawing.Font(lblStepChannel.Font, global::System.Drawing.FontStyle.Bold);
                        lblStepVTP.Font = new global::System.Drawing.Font(lblStepVTP.Font, global::System.Drawing.FontStyle.Regular);
                        lblStepFieldStyle.Font = new global::System.Drawing.Font(lblStepFieldStyle.Font, global::System.Drawing.FontStyle.Regular);
                        lblDesc.Text = GlobalFile.Language.GetString("*frmProjectWizard_desc_Kanal");
                        picStepChannel.BackgroundImage = global::ValvoTra.My.Resources.Resources.button_rechts;
                        // Step 7 is the end: Next is hidden and creating the project is enabled.
                        btnNext.Visible = false;
                        btnCreateProject.Enabled = true;
                        break;
                    }
            }
        }

        /// <summary>
        /// Moves forward from steps 1 to 6; step 7 has no next step. Each branch marks the finished
        /// row with the ok image.
        /// </summary>
        private void btnNext_Click(object sender, global::System.EventArgs e)
        {
            checked
            {
                // On step 7 the button is hidden anyway, and this guard also ignores any stray
                // call.
                if (currentStep <= 6)
                {
                    switch (currentStep - 1)
                    {
                        case 0:
                            {
                                // No name check is needed here, because the button is visible on
                                // step 1 only while the name has non-space text.
                                picStep1.BackgroundImage = global::ValvoTra.My.Resources.Resources.button_ok;
                                setStep(2);
                                break;
                            }

                        case 1:
                            {
                                // An empty folder gives false here, and the button is hidden while
                                // the folder is empty.
                                if (ProjectAlreadyExists() == false)
                                {
                                    picStep2.BackgroundImage = global::ValvoTra.My.Resources.Resources.button_ok;
                                    setStep(3);
                                }
                                else
                                {
                                    Interaction.MsgBox(GlobalFile.Language.GetString("*ProjectAlreadyExistsNotification"), MsgBoxStyle.Information);
                                }

                                break;
                            }

                        case 2:
                            {
                                if (cmbVTP.SelectedItem != null)
                                {
                                    // Same route choice as the Enter key: the user-defined entry
                                    // goes to resolution, and any other target goes to field
                                    // style.
                                    if (Conversions.ToDouble(Operators.CompareString(cmbVTP.SelectedItem.ToString(), GlobalFile.Language.GetString("*frmProjectWizard_userdefined"), false)) == 0)
                                    {
                                        setStep(4);
                                    }
                                    else
                                    {
                                        setStep(6);
                                    }

                                    picStepVTP.BackgroundImage = global::ValvoTra.My.Resources.Resources.button_ok;
                                }
                                else
                                {
                                }

                                break;
                            }

                        case 3:
                            {
                                setStep(5);
                                picStep3.BackgroundImage = global::ValvoTra.My.Resources.Resources.button_ok;
                                break;
                            }

                        case 4:
                            {
                                setStep(6);
                                picStep4.BackgroundImage = global::ValvoTra.My.Resources.Resources.button_ok;
                                break;
                            }

                        case 5:
                            {
                                setStep(7);
                                picStepFieldStyle.BackgroundImage = global::ValvoTra.My.Resources.Resources.button_ok;
                                break;
                            }
                    }
                }
            }
        }

        /// <summary>
        /// Moves back one step. Before leaving, it sets the row of the step being left to the ok
        /// image if that step has a value, or clears the image otherwise. The cases are step
        /// numbers minus two.
        /// </summary>
        private void btnPrevious_Click(object sender, global::System.EventArgs e)
        {
            checked
            {
                if (currentStep >= 2)
                {
                    switch (currentStep - 2)
                    {
                        case 0:
                            {
                                // Example: leaving step 2 with "D:\Work\Projekte\Line2" typed
                                // marks row 2 ok and returns to step 1.
                                if (txtProjectDirectory.Text.TrimEnd(new char[] { }).Length > 0)
                                {
                                    picStep2.BackgroundImage = global::ValvoTra.My.Resources.Resources.button_ok;
                                }
                                else
                                {
                                    picStep2.BackgroundImage = null;
                                }

                                setStep(1);
                                break;
                            }

                        case 1:
                            {
                                if (cmbVTP.SelectedItem != null)
                                {
                                    picStepVTP.BackgroundImage = global::ValvoTra.My.Resources.Resources.button_ok;
                                }
                                else
                                {
                                    picStepVTP.BackgroundImage = null;
                                }

                                setStep(2);
                                break;
                            }

                        case 2:
                            {
                                if (rdbFormatStandard.Checked | rdbFormatUser.Checked)
                                {
                                    picStep3.BackgroundImage = global::ValvoTra.My.Resources.Resources.button_ok;
                                }
                                else
                                {
                                    picStep3.BackgroundImage = null;
                                }

                                setStep(3);
                                break;
                            }

                        case 3:
                            {
                                // An edition is always checked, so leaving step 5 always marks it
                                // ok.
                                picStep4.BackgroundImage = global::ValvoTra.My.Resources.Resources.button_ok;
                                setStep(4);
                                break;
                            }

                        case 4:
                            {
                                if (cmbStyle.SelectedItem != null)
                                {
                                    picStepFieldStyle.BackgroundImage = global::ValvoTra.My.Resources.Resources.button_ok;
                                }
                                else
                                {
                                    picStepFieldStyle.BackgroundImage = null;
                                }

                                // Reverses the forward jump: with a real target, field style goes
                                // back to the target step 3 and skips resolution and edition. With
                                // no target selected, the wizard stays on step 6.
                                if (cmbVTP.SelectedItem != null)
                                {
                                    if (Conversions.ToDouble(Operators.CompareString(cmbVTP.SelectedItem.ToString(), GlobalFile.Language.GetString("*frmProjectWizard_userdefined"), false)) == 0)
                                    {
                                        setStep(5);
                                    }
                                    else
                                    {
                                        setStep(3);
                                    }
                                }

                                break;
                            }

                        case 5:
                            {
                                if (cmbChannel.SelectedItem != null)
                                {
                                    picStepChannel.BackgroundImage = global::ValvoTra.My.Resources.Resources.button_ok;
                                }
                                else
                                {
                                    picStepChannel.BackgroundImage = null;
                                }

                                // From the channel step back to field style.
                                setStep(6);
                                break;
                            }
                    }
                }
            }
        }

        /// <summary>
        /// Close raises FormClosing, which saves the form state.
        /// </summary>
        private void btnCancel_Click(object sender, global::System.EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Drops typed characters that the folder built from the name must not contain: path
        /// separators, wildcards, brackets, quotes, '|' and '.'.
        /// </summary>
        private void txtProjectName_KeyPress(object sender, global::System.Windows.Forms.KeyPressEventArgs e)
        {
            switch (e.KeyChar)
            {
                case '[':
                case '\\':
                case '/':
                case ':':
                case '*':
                case '?':
                case '<':
                case '>':
                case '|':
                case '.':
                case ']':
                case '"':
                    {
                        e.Handled = true;
                        break;
                    }
            }
        }

        /// <summary>
        /// Each change rebuilds the folder as the default project folder plus the name, e.g. name
        /// Line2 gives Path.Combine(DefaultProjectDirectory, "Line2"). Clearing the name clears the
        /// folder and hides Next. This also overwrites a folder chosen in step 2, which setStep
        /// restores on entering step 3.
        /// </summary>
        private void txtProjectName_TextChanged(object sender, global::System.EventArgs e)
        {
            if (txtProjectName.Text.TrimEnd(new char[] { }).Length > 0)
            {
                btnNext.Visible = true;
                txtProjectDirectory.Text = global::System.IO.Path.Combine(GlobalFile.DefaultProjectDirectory, txtProjectName.Text);
            }
            else
            {
                btnNext.Visible = false;
                txtProjectDirectory.Text = string.Empty;
            }
        }

        /// <summary>
        /// Lets the user pick a base folder and keeps the project inside a folder named Projekte.
        /// Example: picking D:\Work with name Line2 gives the parent "work", which is not
        /// "projekte", so the result is D:\Work\Projekte\Line2. Picking D:\Work\Projekte gives
        /// D:\Work\Projekte\Line2.
        /// </summary>
        private void btnProjectDirectory_Click(object sender, global::System.EventArgs e)
        {
            if (fbdProjectDirectory.ShowDialog() == global::System.Windows.Forms.DialogResult.OK)
            {
                string strFolder = fbdProjectDirectory.SelectedPath;
                // Ensures a trailing separator so the name can be appended by plain concatenation.
                if (!strFolder.EndsWith(global::System.IO.Path.DirectorySeparatorChar.ToString()))
                {
                    strFolder = strFolder + global::System.IO.Path.DirectorySeparatorChar;
                }

                // ToLower makes the match case-insensitive, so a folder named PROJEKTE is accepted
                // as it is.
                if (!(Conversions.ToDouble(Operators.CompareString(global::System.IO.Directory.GetParent(strFolder + txtProjectName.Text).Name.ToLower(), "projekte", false)) == 0))
                {
                    txtProjectDirectory.Text = strFolder + "Projekte" + global::System.IO.Path.DirectorySeparatorChar + txtProjectName.Text;
                }
                else
                {
                    txtProjectDirectory.Text = strFolder + txtProjectName.Text;
                }
            }
        }

        /// <summary>
        /// Typing in the width box selects the custom format. 8 is backspace and passes; codes 48
        /// to 57 are the digits 0 to 9; anything else is discarded.
        /// </summary>
        private void txtFormatWidth_KeyPress(object sender, global::System.Windows.Forms.KeyPressEventArgs e)
        {
            rdbFormatUser.Checked = true;
            switch (Strings.Asc(e.KeyChar))
            {
                case 8:
                    {
                        break;
                    }

                default:
                    {
                        if (Strings.Asc(e.KeyChar) < 48 | Strings.Asc(e.KeyChar) > 57)
                        {
                            e.Handled = true;
                        }

                        break;
                    }
            }
        }

        /// <summary>
        /// Same filter as the width box, for the height.
        /// </summary>
        private void txtFormatHeight_KeyPress(object sender, global::System.Windows.Forms.KeyPressEventArgs e)
        {
            rdbFormatUser.Checked = true;
            switch (Strings.Asc(e.KeyChar))
            {
                case 8:
                    {
                        break;
                    }

                default:
                    {
                        if (Strings.Asc(e.KeyChar) < 48 | Strings.Asc(e.KeyChar) > 57)
                        {
                            e.Handled = true;
                        }

                        break;
                    }
            }
        }

        private void lstFormat_SelectedIndexChanged(object sender, global::System.EventArgs e)
        {
            rdbFormatStandard.Checked = true;
        }

        /// <summary>
        /// Picking the standard option shows Next and makes sure some list entry is selected.
        /// Setting the index raises lstFormat_SelectedIndexChanged, which sets Checked to true
        /// again; since the value does not change, no further event follows.
        /// </summary>
        private void rdbFormatStandard_CheckedChanged(object sender, global::System.EventArgs e)
        {
            if (rdbFormatStandard.Checked == true)
            {
                btnNext.Visible = true;
                if (lstFormat.SelectedIndex == -1)
                {
                    lstFormat.SelectedIndex = 0;
                }
            }
            else
            {
            }
        }

        private void txtProjectDirectory_KeyPress(object sender, global::System.Windows.Forms.KeyPressEventArgs e)
        {
            // The system's separator ('/' on Linux) is part of a folder.
            if (e.KeyChar == global::System.IO.Path.DirectorySeparatorChar) return;
            // ':' is not in this list, so drive-qualified paths such as C:\Data can be typed; '.'
            // is blocked, so folder names cannot contain a dot.
            switch (e.KeyChar)
            {
                case '[':
                case '/':
                case '*':
                case '?':
                case '<':
                case '>':
                case '|':
                case '.':
                case ']':
                case '"':
                    {
                        e.Handled = true;
                        break;
                    }
            }
        }

        /// <summary>
        /// Also runs when txtProjectName_TextChanged writes the folder, so Next follows the name on
        /// step 1 as well.
        /// </summary>
        private void txtProjectDirectory_TextChanged(object sender, global::System.EventArgs e)
        {
            if (txtProjectDirectory.Text.TrimEnd(new char[] { }).Length > 0)
            {
                btnNext.Visible = true;
            }
            else
            {
                btnNext.Visible = false;
            }
        }

        /// <summary>
        /// Runs both when the custom format is checked and when it is unchecked.
        /// </summary>
        private void rdbFormatUser_CheckedChanged(object sender, global::System.EventArgs e)
        {
            btnNext.Visible = true;
        }

        private void btnCreateProject_Click(object sender, global::System.EventArgs e)
        {
            createProject();
        }

        /// <summary>
        /// Writes ProjektInfo.xml into an existing project folder; nothing is written if the folder
        /// is null or missing. A real target fills every field from its VTP object. The
        /// user-defined entry fills only CALROZO and Resolution, from the edition and format
        /// controls. Unfilled fields are written as "-".
        /// </summary>
        private void saveProjectInfo(string prjDirectory)
        {
            if (prjDirectory is object && global::System.IO.Directory.Exists(prjDirectory) == true)
            {
                string filename = global::System.IO.Path.Combine(prjDirectory, "ProjektInfo.xml");
                string vtp = "-";
                string calrozo = "-";
                string res = "-";
                string pltf = "-";
                string ram = "-";
                string memory = "-";
                string os = "-";
                string dnet = "-";
                checked
                {
                    try
                    {
                        // With no target selected, every field except FieldStyle stays "-".
                        if (cmbVTP.SelectedItem != null)
                        {
                            // Real targets are VTP objects created by loadVTP; the user-defined
                            // entry is the plain string added first.
                            if (cmbVTP.SelectedItem is VTP)
                            {
                                var vtpobj = (VTP)cmbVTP.SelectedItem;
                                vtp = vtpobj.Name;
                                calrozo = vtpobj.CALROZO.ToString();
                                res = vtpobj.Auflösung;
                                pltf = vtpobj.Platform;
                                memory = vtpobj.Speicher.ToString();
                                ram = vtpobj.RAM.ToString();
                                os = vtpobj.OS;
                                dnet = vtpobj.DotNetFrameWork;
                            }
                            else if (cmbVTP.SelectedItem is string)
                            {
                                // Uses the same radio-to-version mapping as loadDRANETRAList; only
                                // one radio in the group can be checked, so the order of the tests
                                // does not matter.
                                if (rdbCALROZODotNet.Checked)
                                {
                                    calrozo = CALROZO_Version.CALROZO_DotNet_Light.ToString();
                                }
                                else if (rdbCALROZODotNetPRO.Checked)
                                {
                                    calrozo = CALROZO_Version.CALROZO_DotNetPro.ToString();
                                }
                                else if (rdbCALROZODotNetServer.Checked)
                                {
                                    calrozo = CALROZO_Version.CALROZO_DotNet_Server.ToString();
                                }
                                else if (rdbCALROZODotNetCompact.Checked)
                                {
                                    calrozo = CALROZO_Version.CALROZO_DotNet_Embedded_C.ToString();
                                }
                                else if (rdbCALROZODotNetCompactPlus.Checked)
                                {
                                    calrozo = CALROZO_Version.CALROZO_DotNetCompactPlus.ToString();
                                }
                                else
                                {
                                    // With no edition checked, the same default as loadDRANETRAList is
                                    // used.
                                    calrozo = CALROZO_Version.CALROZO_DotNetPro.ToString();
                                }

                                if (rdbFormatUser.Checked)
                                {
                                    // Example: width 1024 and height 768 give "1024x768".
                                    res = txtFormatWidth.Text + "x" + txtFormatHeight.Text;
                                }
                                else if (rdbFormatStandard.Checked && lstFormat.SelectedItem != null)
                                {
                                    // The standard list entry is written as its display text.
                                    res = lstFormat.SelectedItem.ToString();
                                }
                            }
                        }

                        // The elements are always written in the same order: VTP, CALROZO,
                        // Resolution, CPU, Memory, RAM, OS, NET-Framework, FieldStyle.
                        var xmldoc = new global::System.Xml.XmlDocument();
                        global::System.Xml.XmlNode xproj = xmldoc.CreateElement("ProjektInfo");
                        xmldoc.AppendChild(xproj);
                        global::System.Xml.XmlNode xvtp = xmldoc.CreateElement("VTP");
                        xvtp.InnerText = vtp;
                        xproj.AppendChild(xvtp);
                        xvtp = xmldoc.CreateElement("CALROZO");
                        xvtp.InnerText = calrozo;
                        xproj.AppendChild(xvtp);
                        xvtp = xmldoc.CreateElement("Resolution");
                        xvtp.InnerText = res;
                        xproj.AppendChild(xvtp);
                        xvtp = xmldoc.CreateElement("CPU");
                        xvtp.InnerText = pltf;
                        xproj.AppendChild(xvtp);
                        xvtp = xmldoc.CreateElement("Memory");
                        xvtp.InnerText = memory;
                        xproj.AppendChild(xvtp);
                        xvtp = xmldoc.CreateElement("RAM");
                        xvtp.InnerText = ram;
                        xproj.AppendChild(xvtp);
                        xvtp = xmldoc.CreateElement("OS");
                        xvtp.InnerText = os;
                        xproj.AppendChild(xvtp);
                        xvtp = xmldoc.CreateElement("NET-Framework");
                        xvtp.InnerText = dnet;
                        xproj.AppendChild(xvtp);
                        xvtp = xmldoc.CreateElement("FieldStyle");
                        // Falls back to the localized default style name, the same text loadStyles
                        // puts first in cmbStyle.
                        if (cmbStyle.SelectedItem != null)
                        {
                            xvtp.InnerText = cmbStyle.SelectedItem.ToString();
                        }
                        else
                        {
                            xvtp.InnerText = GlobalFile.Language.GetString("*CALLARODefaultFieldStyle");
                        }

                        xproj.AppendChild(xvtp);
                        // XmlDocument.Save replaces an existing ProjektInfo.xml.
                        xmldoc.Save(filename);
                    }
                    catch (global::System.Exception ex)
                    {
                        // Failures are only logged; the user sees no message.
                        global::Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(ex);
                        global::System.Exception ex2 = ex;
                        GlobalFile.WriteToErrorLog(ex2.ToString());
                        global::Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
                    }
                }
            }
        }

        private void rdbCALROZOPro_CheckedChanged(object sender, global::System.EventArgs e)
        {
            btnNext.Enabled = true;
        }

        private void rdbCALROZOLight_CheckedChanged(object sender, global::System.EventArgs e)
        {
            btnNext.Enabled = true;
        }

        private void rdbVOKUL_CheckedChanged(object sender, global::System.EventArgs e)
        {
            btnNext.Enabled = true;
        }

        /// <summary>
        /// Fires when the Light edition is checked and when it is unchecked.
        /// </summary>
        private void rdbCALROZODotNet_CheckedChanged(object sender, global::System.EventArgs e)
        {
            btnNext.Enabled = true;
        }

        /// <summary>
        /// Fills cmbStyle with the localized default entry first, then the file name without
        /// extension of each file in path, and selects the default. A null, empty or missing path
        /// leaves only the default. Files that differ only by extension give two equal entries. The
        /// list is not cleared, so it is filled once, from Load.
        /// </summary>
        private void loadStyles(string path)
        {
            string[] styles = null;
            checked
            {
                try
                {
                    cmbStyle.Items.Add(GlobalFile.Language.GetString("*CALLARODefaultFieldStyle"));
                    // CompareString gives non-zero for any text other than the empty string, so
                    // this is a non-empty check.
                    if (!(path is null) && Conversions.ToDouble(Operators.CompareString(path, string.Empty, false)) != 0 && global::System.IO.Directory.Exists(path))
                    {
                        styles = global::System.IO.Directory.GetFiles(path);
                        if (styles != null && styles.Length > 0)
                        {
                            // BeginUpdate/EndUpdate batch the additions into one repaint.
                            cmbStyle.BeginUpdate();
                            int jj = 0;
                            int loopTo = unchecked(styles.Length) - 1;
                            for (int j = jj; j <= loopTo; j++)
                            {
                                cmbStyle.Items.Add(global::System.IO.Path.GetFileNameWithoutExtension(styles[j]));
                            }

                            cmbStyle.EndUpdate();
                        }
                    }

                    // Index 0 is the default entry, which always exists because it was added
                    // before the folder was read.
                    cmbStyle.SelectedIndex = 0;
                }
                catch (global::System.Exception ex)
                {
                    global::Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(ex);
                    global::System.Exception ex2 = ex;
                    // Read failures, such as an inaccessible folder, are only logged; the default
                    // entry stays usable.
                    GlobalFile.WriteToErrorLog(ex2.ToString());
                    global::Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
                }
                finally
                {
                    styles = null;
                }
            }
        }

        /// <summary>
        /// Reads one target system per line, with fields separated by ';'. Lines with fewer than 9
        /// fields are skipped. Field 8 plus the language index holds the localized text; if it is
        /// missing, an empty string is used. The user-defined entry is always added first, even
        /// when the file does not exist.
        /// </summary>
        private void loadVTP()
        {
            // The first entry is a plain string. Other handlers recognise it by comparing
            // SelectedItem.ToString() with this same localized text and, in saveProjectInfo, by
            // its type.
            cmbVTP.Items.Add(GlobalFile.Language.GetString("*frmProjectWizard_userdefined"));
            if (global::System.IO.File.Exists(global::System.IO.Path.Combine(GlobalFile.SysPath, "VZielsysteme.ini")))
            {
                global::System.IO.StreamReader sr = null;
                checked
                {
                    try
                    {
                        // The file is opened a second time by path after the existence check.
                        sr = new global::System.IO.StreamReader(global::System.IO.Path.Combine(GlobalFile.SysPath, "VZielsysteme.ini"));
                        // Peek returns -1 at end of file, so every line is read, including an
                        // empty last line.
                        while (sr.Peek() > -1)
                        {
                            string line = sr.ReadLine();
                            // A plain split on ';' with no quoting, so a field cannot itself
                            // contain ';'.
                            string[] values = line.Split(';');
                            if (values.Length >= 9)
                            {
                                string lang = string.Empty;
                                if (values.Length > 8 + (int)GlobalFile.Language.Sprache)
                                {
                                    // Example: with a language index of 2, a line needs at least
                                    // 11 fields for values[10] to be read; with 10 fields the text
                                    // stays empty.
                                    lang = values[8 + (int)GlobalFile.Language.Sprache];
                                }

                                // Conversions.ToInteger throws on a non-numeric field 1. That ends
                                // reading at that line with the message below, and entries added
                                // before it are kept.
                                cmbVTP.Items.Add(new VTP(values[0], values[7], Conversions.ToInteger(values[1]), values[2], values[3], values[4], values[5], values[6], lang));
                            }
                        }
                    }
                    catch (global::System.Exception ex)
                    {
                        global::Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(ex);
                        global::System.Exception ex2 = ex;
                        // Shown to the user but not logged, unlike most other catch blocks here.
                        Interaction.MsgBox(ex2.ToString(), MsgBoxStyle.OkOnly);
                        global::Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
                    }
                    finally
                    {
                        // Closes the reader whether reading finished or failed.
                        if (sr != null)
                        {
                            sr.Close();
                            sr.Dispose();
                            sr = null;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// The user-defined target shows overview rows 3 and 4 and moves the field style and
        /// channel rows down by 56 (two rows of 28). A real target hides those rows and moves the
        /// field style and channel rows up to 112 and 140. That target is also shown read-only in
        /// pgrVTP, which loadDRANETRAList uses to tell the two cases apart.
        /// </summary>
        private void cmbVTP_SelectedIndexChanged(object sender, global::System.EventArgs e)
        {
            // An exact, case-sensitive match with the user-defined text.
            if (Conversions.ToDouble(Operators.CompareString(cmbVTP.SelectedItem.ToString(), GlobalFile.Language.GetString("*frmProjectWizard_userdefined"), false)) == 0)
            {
                pgrVTP.SelectedObject = null;
                pgrVTP.Enabled = false;
                lblStep3.Visible = true;
                lblStep4.Visible = true;
                picStep3.Visible = true;
                picStep4.Visible = true;
                checked
                {
                    // 112 + 56 = 168, 117 + 56 = 173 and 140 + 56 = 196 are the designer
                    // positions, which put these rows below step rows 3 (112) and 4 (140).
                    picStepFieldStyle.Top = 112 + 56;
                    lblStepFieldStyle.Top = 117 + 56;
                    picStepChannel.Top = 140 + 56;
                    lblStepChannel.Top = 202;
                }
            }

            else
            {
                // The VTP object itself is shown, so a non-null SelectedObject is how
                // loadDRANETRAList knows a real target was chosen.
                pgrVTP.SelectedObject = cmbVTP.SelectedItem;
                pgrVTP.Enabled = true;
                lblStep3.Visible = false;
                lblStep4.Visible = false;
                picStep3.Visible = false;
                picStep4.Visible = false;
                // With rows 3 and 4 hidden, field style and channel move into the slots at 112 and
                // 140 that those rows leave free.
                picStepFieldStyle.Top = 112;
                lblStepFieldStyle.Top = 117;
                picStepChannel.Top = 140;
                lblStepChannel.Top = 145;
            }

            // Any target selection is a valid choice for step 3.
            btnNext.Visible = true;
        }

        /// <summary>
        /// Refills cmbChannel with the names of the GlobalFile.ChannelNames entries whose version
        /// passes checkCALROZOVersion against the version in use, ordered by SortNR.
        /// </summary>
        private void loadDRANETRAList()
        {
            try
            {
                CALROZO_Version calrozoVersion = default;
                // No object in pgrVTP means the user-defined target, so the version comes from the
                // edition radio buttons, defaulting to the Pro version when none is checked.
                if (pgrVTP.SelectedObject is null)
                {
                    switch (true)
                    {
                        case object _ when rdbCALROZODotNet.Checked:
                            {
                                calrozoVersion = CALROZO_Version.CALROZO_DotNet_Light;
                                break;
                            }

                        case object _ when rdbCALROZODotNetServer.Checked:
                            {
                                calrozoVersion = CALROZO_Version.CALROZO_DotNet_Server;
                                break;
                            }

                        case object _ when rdbCALROZODotNetCompact.Checked:
                            {
                                calrozoVersion = CALROZO_Version.CALROZO_DotNet_Embedded_C;
                                break;
                            }

                        case object _ when rdbCALROZODotNetCompactPlus.Checked:
                            {
                                calrozoVersion = CALROZO_Version.CALROZO_DotNetCompactPlus;
                                break;
                            }

                        case object _ when rdbCALROZODotNetPRO.Checked:
                            {
                                calrozoVersion = CALROZO_Version.CALROZO_DotNetPro;
                                break;
                            }

                        default:
                            {
                                calrozoVersion = CALROZO_Version.CALROZO_DotNetPro;
                                break;
                            }
                    }
                }
                else
                {
                    // A real target carries its own version, and the edition radio buttons are
                    // ignored.
                    var vtp = (VTP)pgrVTP.SelectedObject;
                    calrozoVersion = vtp.CALROZO;
                }

                cmbChannel.Items.Clear();
                checked
                {
                    int i = 0;
                    // Both loops stop at UBound - 1. For an array with upper bound 50, entries 0
                    // to 49 are scanned for sort numbers 0 to 49.
                    int loopTo = Information.UBound(GlobalFile.ChannelNames, 1) - 1;
                    for (int j = i; j <= loopTo; j++)
                    {
                        int k = 0;
                        int loopTo1 = loopTo;
                        // For each sort number, scans all entries, so the list comes out sorted by
                        // SortNR; entries with the same number keep array order. Entries with a
                        // blank name or a SortNR outside the loop range never appear.
                        for (int l = k; l <= loopTo1; l++)
                        {
                            if ((GlobalFile.ChannelNames[l].SortNR == j) && Conversions.ToDouble(Operators.CompareString(GlobalFile.ChannelNames[l].Name.Trim(), "", false)) != 0 && GlobalFile.checkCALROZOVersion(GlobalFile.ChannelNames[l].CalrozoVersion, calrozoVersion))
                            {
                                cmbChannel.Items.Add(GlobalFile.ChannelNames[l].Name.Trim());
                            }
                        }
                    }
                }
            }
            catch (global::System.Exception ex)
            {
                global::Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(ex);
                global::System.Exception ex2 = ex;
                // Errors are shown in a message box and not logged; entries added before the
                // failure stay in the list.
                Interaction.MsgBox("error Load DRANETRA List : " + Constants.vbCrLf + ex2.ToString(), MsgBoxStyle.OkOnly);
                global::Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Maps the selected name back to its position in GlobalFile.ChannelNames and shows a fresh
        /// default Channel for it. Any earlier edits in the grid are dropped.
        /// </summary>
        private void cmbChannel_SelectedIndexChanged(object sender, global::System.EventArgs e)
        {
            checked
            {
                if (cmbChannel.SelectedItem != null)
                {
                    int index = 0;
                    int i = 0;
                    int loopTo = Information.UBound(GlobalFile.ChannelNames, 1) - 1;
                    for (int j = i; j <= loopTo; j++)
                    {
                        // cmbChannel holds trimmed names, so the array side is trimmed for the
                        // comparison; the first match wins.
                        if (Conversions.ToDouble(Operators.CompareString(GlobalFile.ChannelNames[j].Name.Trim(), cmbChannel.SelectedItem.ToString(), false)) == 0)
                        {
                            index = j;
                            break;
                        }
                    }

                    // Example: a match at array index 13 builds Channel("13"). With no match,
                    // index keeps its start value 0.
                    kanal = new Channel(index.ToString());
                    kanal.setToDefaults();
                    // Set before wrapping, so the grid shows only the basic settings.
                    kanal.HideExtendedSettings = true;
                    // The wrapper controls which properties the grid shows; kanal stays the object
                    // being edited.
                    pgrChannel.SelectedObject = new ChannelPropertyDescriptorWrapper(kanal);
                }
            }
        }

        /// <summary>
        /// Starts editing the selected grid property: it finds the first TextBox among the grid's
        /// grandchild controls, focuses it and selects its text. Failures are ignored.
        /// </summary>
        private void EditOnEnterOrF2()
        {
            try
            {
                // Only a real property row qualifies; the test is whether the selected grid item's
                // ToString text starts with that internal type name.
                if (pgrChannel.SelectedGridItem != null && pgrChannel.SelectedGridItem.ToString().StartsWith("System.Windows.Forms.PropertyGridInternal.PropertyDescriptorGridEntry"))
                {
                    foreach (Control ctrl in pgrChannel.Controls)
                    {
                        foreach (Control ctrl2 in ctrl.Controls)
                        {
                            if (ctrl2 is TextBox)
                            {
                                ctrl2.Focus();
                                ((TextBox)ctrl2).SelectAll();
                                // Stops at the first TextBox found, which is taken as the grid's
                                // inline editor.
                                return;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // The error is cleared without a log entry or message, so a failed edit attempt
                // does nothing.
                ProjectData.SetProjectError(ex);
                var ex2 = ex;
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Only for the channel types with dranetraNr 13 or 96: changing the transmission protocol
        /// property resets the baud rate, to 0 for protocol 1 and to 9600 otherwise. The grid
        /// object is re-wrapped so that it shows the new value.
        /// </summary>
        private void pgrChannel_PropertyValueChanged(object s, PropertyValueChangedEventArgs e)
        {
            try
            {
                // kanal is null until a channel has been selected on step 7.
                if (kanal != null)
                {
                    int dranetraNr = kanal.dranetraNr;
                    // All other channel types are left unchanged, whichever property was edited.
                    if (dranetraNr != 13 && dranetraNr != 96)
                    {
                    }
                    else if (string.Compare(e.ChangedItem.Label, GlobalFile.Language.GetString("*frmChannels_transmitProtSAIA"), true) == 0)
                    {
                        if (kanal.ÜbertragungsProtokoll == 1)
                        {
                            // Protocol 1 gets a baud rate of 0; any other protocol value, e.g. 2,
                            // gets 9600.
                            kanal.Baudrate = 0;
                        }
                        else
                        {
                            kanal.Baudrate = 9600;
                        }

                        pgrChannel.SelectedObject = new ChannelPropertyDescriptorWrapper(kanal);
                    }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                var ex2 = ex;
                // Logged and also shown to the user.
                GlobalFile.WriteToErrorLog(ex2.ToString());
                Interaction.MsgBox(ex2.ToString(), MsgBoxStyle.OkOnly);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Opens the style dialog in load mode. After OK it selects the cmbStyle entry whose text
        /// matches the chosen style's name, ignoring case. Example: the dialog returns "Dark" and
        /// the list holds "dark", so "dark" is selected. With no match, the selection stays as it
        /// was.
        /// </summary>
        private void Button1_Click(object sender, global::System.EventArgs e)
        {
            ValvoTra.frmStyles fs = null;
            ValvoTra.CALLAROFieldStyle selectedStyle = null;
            try
            {
                fs = new frmStyles(StyleDialogMode.loadStyle);
                var result = fs.ShowDialog();
                if (result == global::System.Windows.Forms.DialogResult.OK)
                {
                    selectedStyle = fs.selectedFieldStyle;
                    if (selectedStyle != null)
                    {
                        checked
                        {
                            int ii = 0;
                            int loopTo = cmbStyle.Items.Count - 1;
                            for (int i = ii; i <= loopTo; i++)
                            {
                                // The first case-insensitive match wins; null items are skipped.
                                if (cmbStyle.Items[i] != null && string.Compare(cmbStyle.Items[i].ToString(), selectedStyle.Name, true) == 0)
                                {
                                    cmbStyle.SelectedIndex = i;
                                    break;
                                }
                            }
                        }
                    }
                }
            }
            catch (global::System.Exception ex)
            {
                global::Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(ex);
                global::System.Exception ex2 = ex;
                // Failures are only logged and leave cmbStyle unchanged.
                GlobalFile.WriteToErrorLog(ex2.ToString());
                global::Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
            }
            finally
            {
                selectedStyle = null;
                // The dialog is disposed whether it closed normally or an exception was thrown.
                if (fs is object)
                {
                    fs.Dispose();
                    fs = null;
                }
            }
        }
    }
}
