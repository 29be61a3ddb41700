using ValvoTra.My;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{

    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class frmPictureWizard : System.Windows.Forms.Form
    {


        //Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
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


        //Für Windows Form-Designer ist diese Prozedur erforderlich.
        //Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
        //Das Bearbeiten mit dem Code-Editor ist nicht möglich.
        [global::System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new global::System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new global::System.ComponentModel.ComponentResourceManager(typeof(frmPictureWizard));
            this.grpOverview = new global::System.Windows.Forms.GroupBox();
            this.picStepTemplates = new global::System.Windows.Forms.PictureBox();
            this.lblStepTemplates = new global::System.Windows.Forms.Label();
            this.picStep4 = new global::System.Windows.Forms.PictureBox();
            this.picStep3 = new global::System.Windows.Forms.PictureBox();
            this.picStep2 = new global::System.Windows.Forms.PictureBox();
            this.picStep1 = new global::System.Windows.Forms.PictureBox();
            this.lblStep4 = new global::System.Windows.Forms.Label();
            this.lblStep3 = new global::System.Windows.Forms.Label();
            this.lblStep2 = new global::System.Windows.Forms.Label();
            this.lblStep1 = new global::System.Windows.Forms.Label();
            this.grpName = new global::System.Windows.Forms.GroupBox();
            this.txtName = new global::System.Windows.Forms.TextBox();
            this.grpNumber = new global::System.Windows.Forms.GroupBox();
            this.nudNumber = new global::System.Windows.Forms.NumericUpDown();
            this.grpResolution = new global::System.Windows.Forms.GroupBox();
            this.btnSetResolution = new global::System.Windows.Forms.Button();
            this.Label1 = new global::System.Windows.Forms.Label();
            this.rdbFormatUser = new global::System.Windows.Forms.RadioButton();
            this.rdbFormatStandard = new global::System.Windows.Forms.RadioButton();
            this.txtFormatHeight = new global::System.Windows.Forms.TextBox();
            this.txtFormatWidth = new global::System.Windows.Forms.TextBox();
            this.lstFormat = new global::System.Windows.Forms.ListBox();
            this.grpBackground = new global::System.Windows.Forms.GroupBox();
            this.grpImgMode = new global::System.Windows.Forms.GroupBox();
            this.rdbAdjustSize = new global::System.Windows.Forms.RadioButton();
            this.rdbKeepSize = new global::System.Windows.Forms.RadioButton();
            this.pnlGradients = new global::System.Windows.Forms.Panel();
            this.rdbGradientNone = new global::System.Windows.Forms.RadioButton();
            this.rdbGradientHorizontal = new global::System.Windows.Forms.RadioButton();
            this.rdbGradientVertical = new global::System.Windows.Forms.RadioButton();
            this.rdbGradientDiagonal1 = new global::System.Windows.Forms.RadioButton();
            this.rdbGradientDiagonal2 = new global::System.Windows.Forms.RadioButton();
            this.lblGradient = new global::System.Windows.Forms.Label();
            this.lblSecondary = new global::System.Windows.Forms.Label();
            this.lblPrimary = new global::System.Windows.Forms.Label();
            this.lblSecondaryColor = new global::System.Windows.Forms.Label();
            this.picPreview = new global::System.Windows.Forms.PictureBox();
            this.rdbColor = new global::System.Windows.Forms.RadioButton();
            this.rdbPic = new global::System.Windows.Forms.RadioButton();
            this.lblBackgroundColor = new global::System.Windows.Forms.Label();
            this.btnBackgroundPic = new global::System.Windows.Forms.Button();
            this.txtBackground = new global::System.Windows.Forms.TextBox();
            this.btnPrevious = new global::System.Windows.Forms.Button();
            this.btnNext = new global::System.Windows.Forms.Button();
            this.btnCancel = new global::System.Windows.Forms.Button();
            this.btnCreatePicture = new global::System.Windows.Forms.Button();
            this.lblDesc = new global::System.Windows.Forms.Label();
            this.grpTemplates = new global::System.Windows.Forms.GroupBox();
            this.chkMenu = new global::System.Windows.Forms.CheckBox();
            this.chkEndApplication = new global::System.Windows.Forms.CheckBox();
            this.tooltip = new global::System.Windows.Forms.ToolTip(this.components);
            this.picInfo = new global::System.Windows.Forms.PictureBox();
            this.grpOverview.SuspendLayout();
            ((global::System.ComponentModel.ISupportInitialize)this.picStepTemplates).BeginInit();
            ((global::System.ComponentModel.ISupportInitialize)this.picStep4).BeginInit();
            ((global::System.ComponentModel.ISupportInitialize)this.picStep3).BeginInit();
            ((global::System.ComponentModel.ISupportInitialize)this.picStep2).BeginInit();
            ((global::System.ComponentModel.ISupportInitialize)this.picStep1).BeginInit();
            this.grpName.SuspendLayout();
            this.grpNumber.SuspendLayout();
            ((global::System.ComponentModel.ISupportInitialize)this.nudNumber).BeginInit();
            this.grpResolution.SuspendLayout();
            this.grpBackground.SuspendLayout();
            this.grpImgMode.SuspendLayout();
            this.pnlGradients.SuspendLayout();
            ((global::System.ComponentModel.ISupportInitialize)this.picPreview).BeginInit();
            this.grpTemplates.SuspendLayout();
            ((global::System.ComponentModel.ISupportInitialize)this.picInfo).BeginInit();
            this.SuspendLayout();
            // 
            // grpOverview
            // 
            this.grpOverview.Controls.Add(this.picStepTemplates);
            this.grpOverview.Controls.Add(this.lblStepTemplates);
            this.grpOverview.Controls.Add(this.picStep4);
            this.grpOverview.Controls.Add(this.picStep3);
            this.grpOverview.Controls.Add(this.picStep2);
            this.grpOverview.Controls.Add(this.picStep1);
            this.grpOverview.Controls.Add(this.lblStep4);
            this.grpOverview.Controls.Add(this.lblStep3);
            this.grpOverview.Controls.Add(this.lblStep2);
            this.grpOverview.Controls.Add(this.lblStep1);
            this.grpOverview.Location = new global::System.Drawing.Point(7, 10);
            this.grpOverview.Name = "grpOverview";
            this.grpOverview.Size = new global::System.Drawing.Size(226, 322);
            this.grpOverview.TabIndex = 0;
            this.grpOverview.TabStop = false;
            this.grpOverview.Text = "*frmProjectWizard_Overview";
            // 
            // picStepTemplates
            // 
            this.picStepTemplates.BackgroundImageLayout = global::System.Windows.Forms.ImageLayout.Stretch;
            this.picStepTemplates.Location = new global::System.Drawing.Point(6, 131);
            this.picStepTemplates.Name = "picStepTemplates";
            this.picStepTemplates.Size = new global::System.Drawing.Size(23, 22);
            this.picStepTemplates.TabIndex = 17;
            this.picStepTemplates.TabStop = false;
            // 
            // lblStepTemplates
            // 
            this.lblStepTemplates.AutoSize = true;
            this.lblStepTemplates.Location = new global::System.Drawing.Point(35, 136);
            this.lblStepTemplates.Name = "lblStepTemplates";
            this.lblStepTemplates.Size = new global::System.Drawing.Size(168, 13);
            this.lblStepTemplates.TabIndex = 16;
            this.lblStepTemplates.Text = "*frmPictureWizard_StepTemplates";
            // 
            // picStep4
            // 
            this.picStep4.BackgroundImageLayout = global::System.Windows.Forms.ImageLayout.Stretch;
            this.picStep4.Location = new global::System.Drawing.Point(6, 103);
            this.picStep4.Name = "picStep4";
            this.picStep4.Size = new global::System.Drawing.Size(23, 22);
            this.picStep4.TabIndex = 15;
            this.picStep4.TabStop = false;
            // 
            // picStep3
            // 
            this.picStep3.BackgroundImageLayout = global::System.Windows.Forms.ImageLayout.Stretch;
            this.picStep3.Location = new global::System.Drawing.Point(6, 75);
            this.picStep3.Name = "picStep3";
            this.picStep3.Size = new global::System.Drawing.Size(23, 22);
            this.picStep3.TabIndex = 14;
            this.picStep3.TabStop = false;
            // 
            // picStep2
            // 
            this.picStep2.BackgroundImageLayout = global::System.Windows.Forms.ImageLayout.Stretch;
            this.picStep2.Location = new global::System.Drawing.Point(6, 47);
            this.picStep2.Name = "picStep2";
            this.picStep2.Size = new global::System.Drawing.Size(23, 22);
            this.picStep2.TabIndex = 13;
            this.picStep2.TabStop = false;
            // 
            // picStep1
            // 
            this.picStep1.BackgroundImageLayout = global::System.Windows.Forms.ImageLayout.Stretch;
            this.picStep1.Location = new global::System.Drawing.Point(6, 19);
            this.picStep1.Name = "picStep1";
            this.picStep1.Size = new global::System.Drawing.Size(23, 22);
            this.picStep1.TabIndex = 12;
            this.picStep1.TabStop = false;
            // 
            // lblStep4
            // 
            this.lblStep4.AutoSize = true;
            this.lblStep4.Location = new global::System.Drawing.Point(35, 108);
            this.lblStep4.Name = "lblStep4";
            this.lblStep4.Size = new global::System.Drawing.Size(125, 13);
            this.lblStep4.TabIndex = 11;
            this.lblStep4.Text = "*frmPictureWizard_Step4";
            // 
            // lblStep3
            // 
            this.lblStep3.AutoSize = true;
            this.lblStep3.Location = new global::System.Drawing.Point(35, 80);
            this.lblStep3.Name = "lblStep3";
            this.lblStep3.Size = new global::System.Drawing.Size(125, 13);
            this.lblStep3.TabIndex = 10;
            this.lblStep3.Text = "*frmPictureWizard_Step3";
            // 
            // lblStep2
            // 
            this.lblStep2.AutoSize = true;
            this.lblStep2.Location = new global::System.Drawing.Point(35, 52);
            this.lblStep2.Name = "lblStep2";
            this.lblStep2.Size = new global::System.Drawing.Size(125, 13);
            this.lblStep2.TabIndex = 9;
            this.lblStep2.Text = "*frmPictureWizard_Step2";
            // 
            // lblStep1
            // 
            this.lblStep1.AutoSize = true;
            this.lblStep1.Location = new global::System.Drawing.Point(35, 24);
            this.lblStep1.Name = "lblStep1";
            this.lblStep1.Size = new global::System.Drawing.Size(125, 13);
            this.lblStep1.TabIndex = 8;
            this.lblStep1.Text = "*frmPictureWizard_Step1";
            // 
            // grpName
            // 
            this.grpName.Controls.Add(this.txtName);
            this.grpName.Location = new global::System.Drawing.Point(240, 10);
            this.grpName.Name = "grpName";
            this.grpName.Size = new global::System.Drawing.Size(387, 322);
            this.grpName.TabIndex = 1;
            this.grpName.TabStop = false;
            this.grpName.Text = "*frmPictureWizard_grpName";
            // 
            // txtName
            // 
            this.txtName.Location = new global::System.Drawing.Point(11, 19);
            this.txtName.Name = "txtName";
            this.txtName.Size = new global::System.Drawing.Size(298, 20);
            this.txtName.TabIndex = 0;
            // 
            // grpNumber
            // 
            this.grpNumber.Controls.Add(this.nudNumber);
            this.grpNumber.Location = new global::System.Drawing.Point(649, 262);
            this.grpNumber.Name = "grpNumber";
            this.grpNumber.Size = new global::System.Drawing.Size(319, 45);
            this.grpNumber.TabIndex = 2;
            this.grpNumber.TabStop = false;
            this.grpNumber.Text = "*frmPictureWizard_grpNumber";
            // 
            // nudNumber
            // 
            this.nudNumber.Location = new global::System.Drawing.Point(11, 19);
            this.nudNumber.Maximum = new decimal(new int[] {
            9999,
            0,
            0,
            0});
            this.nudNumber.Minimum = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.nudNumber.Name = "nudNumber";
            this.nudNumber.Size = new global::System.Drawing.Size(70, 20);
            this.nudNumber.TabIndex = 0;
            this.nudNumber.TextAlign = global::System.Windows.Forms.HorizontalAlignment.Center;
            this.nudNumber.Value = new decimal(new int[] {
            1,
            0,
            0,
            0});
            // 
            // grpResolution
            // 
            this.grpResolution.Controls.Add(this.btnSetResolution);
            this.grpResolution.Controls.Add(this.Label1);
            this.grpResolution.Controls.Add(this.rdbFormatUser);
            this.grpResolution.Controls.Add(this.rdbFormatStandard);
            this.grpResolution.Controls.Add(this.txtFormatHeight);
            this.grpResolution.Controls.Add(this.txtFormatWidth);
            this.grpResolution.Controls.Add(this.lstFormat);
            this.grpResolution.Location = new global::System.Drawing.Point(22, 384);
            this.grpResolution.Name = "grpResolution";
            this.grpResolution.Size = new global::System.Drawing.Size(319, 234);
            this.grpResolution.TabIndex = 2;
            this.grpResolution.TabStop = false;
            this.grpResolution.Text = "*frmPictureWizard_grpResolution";
            // 
            // btnSetResolution
            // 
            this.btnSetResolution.Location = new global::System.Drawing.Point(135, 203);
            this.btnSetResolution.Name = "btnSetResolution";
            this.btnSetResolution.Size = new global::System.Drawing.Size(174, 25);
            this.btnSetResolution.TabIndex = 12;
            this.btnSetResolution.Text = "Als Standard setzen";
            this.btnSetResolution.UseVisualStyleBackColor = true;
            // 
            // Label1
            // 
            this.Label1.Location = new global::System.Drawing.Point(200, 180);
            this.Label1.Name = "Label1";
            this.Label1.Size = new global::System.Drawing.Size(15, 15);
            this.Label1.TabIndex = 11;
            this.Label1.Text = "X";
            // 
            // rdbFormatUser
            // 
            this.rdbFormatUser.AutoSize = true;
            this.rdbFormatUser.Location = new global::System.Drawing.Point(11, 177);
            this.rdbFormatUser.Name = "rdbFormatUser";
            this.rdbFormatUser.Size = new global::System.Drawing.Size(184, 17);
            this.rdbFormatUser.TabIndex = 10;
            this.rdbFormatUser.Text = "*frmProjectWizard_rdbFormatUser";
            this.rdbFormatUser.UseVisualStyleBackColor = true;
            // 
            // rdbFormatStandard
            // 
            this.rdbFormatStandard.AutoSize = true;
            this.rdbFormatStandard.Location = new global::System.Drawing.Point(11, 22);
            this.rdbFormatStandard.Name = "rdbFormatStandard";
            this.rdbFormatStandard.Size = new global::System.Drawing.Size(205, 17);
            this.rdbFormatStandard.TabIndex = 9;
            this.rdbFormatStandard.Text = "*frmProjectWizard_rdbFormatStandard";
            this.rdbFormatStandard.UseVisualStyleBackColor = true;
            // 
            // txtFormatHeight
            // 
            this.txtFormatHeight.Location = new global::System.Drawing.Point(216, 177);
            this.txtFormatHeight.MaxLength = 4;
            this.txtFormatHeight.Name = "txtFormatHeight";
            this.txtFormatHeight.Size = new global::System.Drawing.Size(60, 20);
            this.txtFormatHeight.TabIndex = 8;
            this.txtFormatHeight.TextAlign = global::System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // txtFormatWidth
            // 
            this.txtFormatWidth.Location = new global::System.Drawing.Point(136, 177);
            this.txtFormatWidth.MaxLength = 5;
            this.txtFormatWidth.Name = "txtFormatWidth";
            this.txtFormatWidth.Size = new global::System.Drawing.Size(60, 20);
            this.txtFormatWidth.TabIndex = 7;
            this.txtFormatWidth.TextAlign = global::System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // lstFormat
            // 
            this.lstFormat.FormattingEnabled = true;
            this.lstFormat.Location = new global::System.Drawing.Point(135, 22);
            this.lstFormat.Name = "lstFormat";
            this.lstFormat.Size = new global::System.Drawing.Size(174, 147);
            this.lstFormat.TabIndex = 6;
            // 
            // grpBackground
            // 
            this.grpBackground.Controls.Add(this.grpImgMode);
            this.grpBackground.Controls.Add(this.pnlGradients);
            this.grpBackground.Controls.Add(this.lblGradient);
            this.grpBackground.Controls.Add(this.lblSecondary);
            this.grpBackground.Controls.Add(this.lblPrimary);
            this.grpBackground.Controls.Add(this.lblSecondaryColor);
            this.grpBackground.Controls.Add(this.picPreview);
            this.grpBackground.Controls.Add(this.rdbColor);
            this.grpBackground.Controls.Add(this.rdbPic);
            this.grpBackground.Controls.Add(this.lblBackgroundColor);
            this.grpBackground.Controls.Add(this.btnBackgroundPic);
            this.grpBackground.Controls.Add(this.txtBackground);
            this.grpBackground.Location = new global::System.Drawing.Point(381, 384);
            this.grpBackground.Name = "grpBackground";
            this.grpBackground.Size = new global::System.Drawing.Size(419, 370);
            this.grpBackground.TabIndex = 2;
            this.grpBackground.TabStop = false;
            this.grpBackground.Text = "*frmPictureWizard_grpBackground";
            // 
            // grpImgMode
            // 
            this.grpImgMode.Controls.Add(this.rdbAdjustSize);
            this.grpImgMode.Controls.Add(this.rdbKeepSize);
            this.grpImgMode.Location = new global::System.Drawing.Point(199, 121);
            this.grpImgMode.Name = "grpImgMode";
            this.grpImgMode.Size = new global::System.Drawing.Size(164, 73);
            this.grpImgMode.TabIndex = 15;
            this.grpImgMode.TabStop = false;
            this.grpImgMode.Text = "*frmPictureWizard_ImgMode";
            // 
            // rdbAdjustSize
            // 
            this.rdbAdjustSize.AutoSize = true;
            this.rdbAdjustSize.Location = new global::System.Drawing.Point(18, 42);
            this.rdbAdjustSize.Name = "rdbAdjustSize";
            this.rdbAdjustSize.Size = new global::System.Drawing.Size(161, 17);
            this.rdbAdjustSize.TabIndex = 1;
            this.rdbAdjustSize.Text = "*frmPictureWizard_ImgAdjust";
            this.rdbAdjustSize.UseVisualStyleBackColor = true;
            // 
            // rdbKeepSize
            // 
            this.rdbKeepSize.AutoSize = true;
            this.rdbKeepSize.Checked = true;
            this.rdbKeepSize.Location = new global::System.Drawing.Point(18, 19);
            this.rdbKeepSize.Name = "rdbKeepSize";
            this.rdbKeepSize.Size = new global::System.Drawing.Size(157, 17);
            this.rdbKeepSize.TabIndex = 0;
            this.rdbKeepSize.TabStop = true;
            this.rdbKeepSize.Text = "*frmPictureWizard_ImgKeep";
            this.rdbKeepSize.UseVisualStyleBackColor = true;
            // 
            // pnlGradients
            // 
            this.pnlGradients.Controls.Add(this.rdbGradientNone);
            this.pnlGradients.Controls.Add(this.rdbGradientHorizontal);
            this.pnlGradients.Controls.Add(this.rdbGradientVertical);
            this.pnlGradients.Controls.Add(this.rdbGradientDiagonal1);
            this.pnlGradients.Controls.Add(this.rdbGradientDiagonal2);
            this.pnlGradients.Location = new global::System.Drawing.Point(116, 61);
            this.pnlGradients.Name = "pnlGradients";
            this.pnlGradients.Size = new global::System.Drawing.Size(252, 26);
            this.pnlGradients.TabIndex = 14;
            // 
            // rdbGradientNone
            // 
            this.rdbGradientNone.AccessibleRole = global::System.Windows.Forms.AccessibleRole.None;
            this.rdbGradientNone.AutoSize = true;
            this.rdbGradientNone.Checked = true;
            this.rdbGradientNone.Image = global::ValvoTra.My.Resources.Resources.Farbverlauf_kein;
            this.rdbGradientNone.Location = new global::System.Drawing.Point(3, 3);
            this.rdbGradientNone.Name = "rdbGradientNone";
            this.rdbGradientNone.Size = new global::System.Drawing.Size(44, 20);
            this.rdbGradientNone.TabIndex = 6;
            this.rdbGradientNone.TabStop = true;
            this.rdbGradientNone.UseVisualStyleBackColor = true;
            // 
            // rdbGradientHorizontal
            // 
            this.rdbGradientHorizontal.AutoSize = true;
            this.rdbGradientHorizontal.Image = global::ValvoTra.My.Resources.Resources.LanneTecPaint_Farbverlauf_horizontal;
            this.rdbGradientHorizontal.Location = new global::System.Drawing.Point(53, 3);
            this.rdbGradientHorizontal.Name = "rdbGradientHorizontal";
            this.rdbGradientHorizontal.Size = new global::System.Drawing.Size(44, 20);
            this.rdbGradientHorizontal.TabIndex = 0;
            this.rdbGradientHorizontal.UseVisualStyleBackColor = true;
            // 
            // rdbGradientVertical
            // 
            this.rdbGradientVertical.AutoSize = true;
            this.rdbGradientVertical.Image = global::ValvoTra.My.Resources.Resources.LanneTecPaint_Farbverlauf_vertikal;
            this.rdbGradientVertical.Location = new global::System.Drawing.Point(103, 3);
            this.rdbGradientVertical.Name = "rdbGradientVertical";
            this.rdbGradientVertical.Size = new global::System.Drawing.Size(44, 20);
            this.rdbGradientVertical.TabIndex = 1;
            this.rdbGradientVertical.UseVisualStyleBackColor = true;
            // 
            // rdbGradientDiagonal1
            // 
            this.rdbGradientDiagonal1.AutoSize = true;
            this.rdbGradientDiagonal1.Image = global::ValvoTra.My.Resources.Resources.LanneTecPaint_Farbverlauf_diagonal1;
            this.rdbGradientDiagonal1.Location = new global::System.Drawing.Point(153, 3);
            this.rdbGradientDiagonal1.Name = "rdbGradientDiagonal1";
            this.rdbGradientDiagonal1.Size = new global::System.Drawing.Size(44, 20);
            this.rdbGradientDiagonal1.TabIndex = 2;
            this.rdbGradientDiagonal1.UseVisualStyleBackColor = true;
            // 
            // rdbGradientDiagonal2
            // 
            this.rdbGradientDiagonal2.AccessibleRole = global::System.Windows.Forms.AccessibleRole.None;
            this.rdbGradientDiagonal2.AutoSize = true;
            this.rdbGradientDiagonal2.Image = global::ValvoTra.My.Resources.Resources.LanneTecPaint_Farbverlauf_diagonal2;
            this.rdbGradientDiagonal2.Location = new global::System.Drawing.Point(203, 3);
            this.rdbGradientDiagonal2.Name = "rdbGradientDiagonal2";
            this.rdbGradientDiagonal2.Size = new global::System.Drawing.Size(44, 20);
            this.rdbGradientDiagonal2.TabIndex = 3;
            this.rdbGradientDiagonal2.UseVisualStyleBackColor = true;
            // 
            // lblGradient
            // 
            this.lblGradient.Location = new global::System.Drawing.Point(55, 68);
            this.lblGradient.Name = "lblGradient";
            this.lblGradient.Size = new global::System.Drawing.Size(55, 16);
            this.lblGradient.TabIndex = 13;
            this.lblGradient.Text = "*frmPictureWizard_lblGradient";
            // 
            // lblSecondary
            // 
            this.lblSecondary.Location = new global::System.Drawing.Point(215, 44);
            this.lblSecondary.Name = "lblSecondary";
            this.lblSecondary.Size = new global::System.Drawing.Size(58, 13);
            this.lblSecondary.TabIndex = 12;
            this.lblSecondary.Text = "*frmPictureWizard_lblSecondaryColor";
            // 
            // lblPrimary
            // 
            this.lblPrimary.Location = new global::System.Drawing.Point(55, 43);
            this.lblPrimary.Name = "lblPrimary";
            this.lblPrimary.Size = new global::System.Drawing.Size(61, 14);
            this.lblPrimary.TabIndex = 11;
            this.lblPrimary.Text = "*frmPictureWizard_lblPrimaryColor";
            // 
            // lblSecondaryColor
            // 
            this.lblSecondaryColor.BackColor = global::System.Drawing.Color.CornflowerBlue;
            this.lblSecondaryColor.BorderStyle = global::System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblSecondaryColor.Location = new global::System.Drawing.Point(279, 42);
            this.lblSecondaryColor.Name = "lblSecondaryColor";
            this.lblSecondaryColor.Size = new global::System.Drawing.Size(41, 15);
            this.lblSecondaryColor.TabIndex = 10;
            // 
            // picPreview
            // 
            this.picPreview.BackgroundImageLayout = global::System.Windows.Forms.ImageLayout.Zoom;
            this.picPreview.Location = new global::System.Drawing.Point(58, 121);
            this.picPreview.Name = "picPreview";
            this.picPreview.Size = new global::System.Drawing.Size(122, 122);
            this.picPreview.TabIndex = 8;
            this.picPreview.TabStop = false;
            // 
            // rdbColor
            // 
            this.rdbColor.AutoSize = true;
            this.rdbColor.Checked = true;
            this.rdbColor.Location = new global::System.Drawing.Point(6, 22);
            this.rdbColor.Name = "rdbColor";
            this.rdbColor.Size = new global::System.Drawing.Size(154, 17);
            this.rdbColor.TabIndex = 7;
            this.rdbColor.TabStop = true;
            this.rdbColor.Text = "*frmPictureWizard_rdbColor";
            this.rdbColor.UseVisualStyleBackColor = true;
            // 
            // rdbPic
            // 
            this.rdbPic.AutoSize = true;
            this.rdbPic.Location = new global::System.Drawing.Point(6, 96);
            this.rdbPic.Name = "rdbPic";
            this.rdbPic.Size = new global::System.Drawing.Size(145, 17);
            this.rdbPic.TabIndex = 6;
            this.rdbPic.TabStop = true;
            this.rdbPic.Text = "*frmPictureWizard_rdbPic";
            this.rdbPic.UseVisualStyleBackColor = true;
            // 
            // lblBackgroundColor
            // 
            this.lblBackgroundColor.BackColor = global::System.Drawing.Color.CornflowerBlue;
            this.lblBackgroundColor.BorderStyle = global::System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblBackgroundColor.Location = new global::System.Drawing.Point(119, 43);
            this.lblBackgroundColor.Name = "lblBackgroundColor";
            this.lblBackgroundColor.Size = new global::System.Drawing.Size(41, 15);
            this.lblBackgroundColor.TabIndex = 5;
            // 
            // btnBackgroundPic
            // 
            this.btnBackgroundPic.Location = new global::System.Drawing.Point(334, 95);
            this.btnBackgroundPic.Name = "btnBackgroundPic";
            this.btnBackgroundPic.Size = new global::System.Drawing.Size(29, 20);
            this.btnBackgroundPic.TabIndex = 3;
            this.btnBackgroundPic.Text = "...";
            this.btnBackgroundPic.UseVisualStyleBackColor = true;
            // 
            // txtBackground
            // 
            this.txtBackground.Location = new global::System.Drawing.Point(58, 95);
            this.txtBackground.Name = "txtBackground";
            this.txtBackground.Size = new global::System.Drawing.Size(270, 20);
            this.txtBackground.TabIndex = 1;
            // 
            // btnPrevious
            // 
            this.btnPrevious.BackgroundImage = global::ValvoTra.My.Resources.Resources.button_links1;
            this.btnPrevious.BackgroundImageLayout = global::System.Windows.Forms.ImageLayout.Stretch;
            this.btnPrevious.Location = new global::System.Drawing.Point(449, 338);
            this.btnPrevious.Name = "btnPrevious";
            this.btnPrevious.Size = new global::System.Drawing.Size(29, 29);
            this.btnPrevious.TabIndex = 10;
            this.btnPrevious.UseVisualStyleBackColor = true;
            this.btnPrevious.Visible = false;
            // 
            // btnNext
            // 
            this.btnNext.BackgroundImage = (global::System.Drawing.Image)resources.GetObject("btnNext.BackgroundImage");
            this.btnNext.BackgroundImageLayout = global::System.Windows.Forms.ImageLayout.Stretch;
            this.btnNext.Location = new global::System.Drawing.Point(598, 338);
            this.btnNext.Name = "btnNext";
            this.btnNext.Size = new global::System.Drawing.Size(29, 29);
            this.btnNext.TabIndex = 9;
            this.btnNext.UseVisualStyleBackColor = true;
            this.btnNext.Visible = false;
            // 
            // btnCancel
            // 
            this.btnCancel.Image = global::ValvoTra.My.Resources.Resources.btnCancel_24;
            this.btnCancel.Location = new global::System.Drawing.Point(7, 338);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new global::System.Drawing.Size(108, 29);
            this.btnCancel.TabIndex = 8;
            this.btnCancel.Text = "*btnCancel";
            this.btnCancel.TextAlign = global::System.Drawing.ContentAlignment.MiddleRight;
            this.btnCancel.TextImageRelation = global::System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // btnCreatePicture
            // 
            this.btnCreatePicture.Enabled = false;
            this.btnCreatePicture.Location = new global::System.Drawing.Point(484, 338);
            this.btnCreatePicture.Name = "btnCreatePicture";
            this.btnCreatePicture.Size = new global::System.Drawing.Size(108, 29);
            this.btnCreatePicture.TabIndex = 7;
            this.btnCreatePicture.Text = "*frmPictureWizard_btnCreatePicture";
            this.btnCreatePicture.UseVisualStyleBackColor = true;
            // 
            // lblDesc
            // 
            this.lblDesc.Location = new global::System.Drawing.Point(657, 149);
            this.lblDesc.Name = "lblDesc";
            this.lblDesc.Size = new global::System.Drawing.Size(340, 65);
            this.lblDesc.TabIndex = 11;
            this.lblDesc.Text = "lblDesc";
            // 
            // grpTemplates
            // 
            this.grpTemplates.Controls.Add(this.chkMenu);
            this.grpTemplates.Controls.Add(this.chkEndApplication);
            this.grpTemplates.Location = new global::System.Drawing.Point(725, 44);
            this.grpTemplates.Name = "grpTemplates";
            this.grpTemplates.Size = new global::System.Drawing.Size(147, 90);
            this.grpTemplates.TabIndex = 13;
            this.grpTemplates.TabStop = false;
            this.grpTemplates.Text = "*frmPictureWizard_grpTemplates";
            this.grpTemplates.Visible = false;
            // 
            // chkMenu
            // 
            this.chkMenu.AutoSize = true;
            this.chkMenu.Location = new global::System.Drawing.Point(15, 19);
            this.chkMenu.Name = "chkMenu";
            this.chkMenu.Size = new global::System.Drawing.Size(161, 17);
            this.chkMenu.TabIndex = 13;
            this.chkMenu.Text = "*frmPictureWizard_chkMenu";
            this.chkMenu.UseVisualStyleBackColor = true;
            // 
            // chkEndApplication
            // 
            this.chkEndApplication.AutoSize = true;
            this.chkEndApplication.Location = new global::System.Drawing.Point(15, 41);
            this.chkEndApplication.Name = "chkEndApplication";
            this.chkEndApplication.Size = new global::System.Drawing.Size(172, 17);
            this.chkEndApplication.TabIndex = 12;
            this.chkEndApplication.Text = "*frmPictureWizard_chkEndApp";
            this.chkEndApplication.UseVisualStyleBackColor = true;
            // 
            // tooltip
            // 
            this.tooltip.IsBalloon = true;
            this.tooltip.ToolTipIcon = global::System.Windows.Forms.ToolTipIcon.Info;
            // 
            // picInfo
            // 
            this.picInfo.BackgroundImage = (global::System.Drawing.Image)resources.GetObject("picInfo.BackgroundImage");
            this.picInfo.BackgroundImageLayout = global::System.Windows.Forms.ImageLayout.Stretch;
            this.picInfo.Location = new global::System.Drawing.Point(661, 116);
            this.picInfo.Name = "picInfo";
            this.picInfo.Size = new global::System.Drawing.Size(30, 30);
            this.picInfo.TabIndex = 14;
            this.picInfo.TabStop = false;
            // 
            // frmPictureWizard
            // 
            this.AutoScaleDimensions = new global::System.Drawing.SizeF(6f, 13f);
            this.AutoScaleMode = global::System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = global::System.Drawing.Color.FromArgb(222, 222, 222);
            this.ClientSize = new global::System.Drawing.Size(884, 810);
            this.Controls.Add(this.picInfo);
            this.Controls.Add(this.grpTemplates);
            this.Controls.Add(this.lblDesc);
            this.Controls.Add(this.btnPrevious);
            this.Controls.Add(this.btnNext);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnCreatePicture);
            this.Controls.Add(this.grpBackground);
            this.Controls.Add(this.grpResolution);
            this.Controls.Add(this.grpNumber);
            this.Controls.Add(this.grpName);
            this.Controls.Add(this.grpOverview);
            this.FormBorderStyle = global::System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = (global::System.Drawing.Icon)resources.GetObject("$this.Icon");
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.Name = "frmPictureWizard";
            this.ShowInTaskbar = false;
            this.StartPosition = global::System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "*frmPictureWizard";
            this.grpOverview.ResumeLayout(false);
            this.grpOverview.PerformLayout();
            ((global::System.ComponentModel.ISupportInitialize)this.picStepTemplates).EndInit();
            ((global::System.ComponentModel.ISupportInitialize)this.picStep4).EndInit();
            ((global::System.ComponentModel.ISupportInitialize)this.picStep3).EndInit();
            ((global::System.ComponentModel.ISupportInitialize)this.picStep2).EndInit();
            ((global::System.ComponentModel.ISupportInitialize)this.picStep1).EndInit();
            this.grpName.ResumeLayout(false);
            this.grpName.PerformLayout();
            this.grpNumber.ResumeLayout(false);
            ((global::System.ComponentModel.ISupportInitialize)this.nudNumber).EndInit();
            this.grpResolution.ResumeLayout(false);
            this.grpResolution.PerformLayout();
            this.grpBackground.ResumeLayout(false);
            this.grpBackground.PerformLayout();
            this.grpImgMode.ResumeLayout(false);
            this.grpImgMode.PerformLayout();
            this.pnlGradients.ResumeLayout(false);
            this.pnlGradients.PerformLayout();
            ((global::System.ComponentModel.ISupportInitialize)this.picPreview).EndInit();
            this.grpTemplates.ResumeLayout(false);
            this.grpTemplates.PerformLayout();
            ((global::System.ComponentModel.ISupportInitialize)this.picInfo).EndInit();
            this.ResumeLayout(false);
        }

        internal virtual System.Windows.Forms.GroupBox grpOverview
        {
            get
            {
                return withEventsField_grpOverview;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                withEventsField_grpOverview = value;
            }
        }
        private System.Windows.Forms.GroupBox withEventsField_grpOverview;
        internal virtual System.Windows.Forms.GroupBox grpName
        {
            get
            {
                return withEventsField_grpName;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                withEventsField_grpName = value;
            }
        }
        private System.Windows.Forms.GroupBox withEventsField_grpName;
        internal virtual System.Windows.Forms.PictureBox picStep4
        {
            get
            {
                return withEventsField_picStep4;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                withEventsField_picStep4 = value;
            }
        }
        private System.Windows.Forms.PictureBox withEventsField_picStep4;
        internal virtual System.Windows.Forms.PictureBox picStep3
        {
            get
            {
                return withEventsField_picStep3;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                withEventsField_picStep3 = value;
            }
        }
        private System.Windows.Forms.PictureBox withEventsField_picStep3;
        internal virtual System.Windows.Forms.PictureBox picStep2
        {
            get
            {
                return withEventsField_picStep2;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                withEventsField_picStep2 = value;
            }
        }
        private System.Windows.Forms.PictureBox withEventsField_picStep2;
        internal virtual System.Windows.Forms.PictureBox picStep1
        {
            get
            {
                return withEventsField_picStep1;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                withEventsField_picStep1 = value;
            }
        }
        private System.Windows.Forms.PictureBox withEventsField_picStep1;
        internal virtual System.Windows.Forms.Label lblStep4
        {
            get
            {
                return withEventsField_lblStep4;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                withEventsField_lblStep4 = value;
            }
        }
        private System.Windows.Forms.Label withEventsField_lblStep4;
        internal virtual System.Windows.Forms.Label lblStep3
        {
            get
            {
                return withEventsField_lblStep3;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                withEventsField_lblStep3 = value;
            }
        }
        private System.Windows.Forms.Label withEventsField_lblStep3;
        internal virtual System.Windows.Forms.Label lblStep2
        {
            get
            {
                return withEventsField_lblStep2;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                withEventsField_lblStep2 = value;
            }
        }
        private System.Windows.Forms.Label withEventsField_lblStep2;
        internal virtual System.Windows.Forms.Label lblStep1
        {
            get
            {
                return withEventsField_lblStep1;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                withEventsField_lblStep1 = value;
            }
        }
        private System.Windows.Forms.Label withEventsField_lblStep1;
        internal virtual System.Windows.Forms.GroupBox grpNumber
        {
            get
            {
                return withEventsField_grpNumber;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                withEventsField_grpNumber = value;
            }
        }
        private System.Windows.Forms.GroupBox withEventsField_grpNumber;
        internal virtual System.Windows.Forms.GroupBox grpResolution
        {
            get
            {
                return withEventsField_grpResolution;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                withEventsField_grpResolution = value;
            }
        }
        private System.Windows.Forms.GroupBox withEventsField_grpResolution;
        internal virtual System.Windows.Forms.GroupBox grpBackground
        {
            get
            {
                return withEventsField_grpBackground;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                withEventsField_grpBackground = value;
            }
        }
        private System.Windows.Forms.GroupBox withEventsField_grpBackground;
        internal virtual System.Windows.Forms.TextBox txtName
        {
            get
            {
                return withEventsField_txtName;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (withEventsField_txtName != null)
                {
                    withEventsField_txtName.TextChanged -= txtName_TextChanged;
                }
                withEventsField_txtName = value;
                if (withEventsField_txtName != null)
                {
                    withEventsField_txtName.TextChanged += txtName_TextChanged;
                }
            }
        }
        private System.Windows.Forms.TextBox withEventsField_txtName;
        internal virtual System.Windows.Forms.NumericUpDown nudNumber
        {
            get
            {
                return withEventsField_nudNumber;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                withEventsField_nudNumber = value;
            }
        }
        private System.Windows.Forms.NumericUpDown withEventsField_nudNumber;
        internal virtual System.Windows.Forms.Label Label1
        {
            get
            {
                return withEventsField_Label1;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                withEventsField_Label1 = value;
            }
        }
        private System.Windows.Forms.Label withEventsField_Label1;
        internal virtual System.Windows.Forms.RadioButton rdbFormatUser
        {
            get
            {
                return withEventsField_rdbFormatUser;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (withEventsField_rdbFormatUser != null)
                {
                    withEventsField_rdbFormatUser.CheckedChanged -= rdbFormatUser_CheckedChanged;
                }
                withEventsField_rdbFormatUser = value;
                if (withEventsField_rdbFormatUser != null)
                {
                    withEventsField_rdbFormatUser.CheckedChanged += rdbFormatUser_CheckedChanged;
                }
            }
        }
        private System.Windows.Forms.RadioButton withEventsField_rdbFormatUser;
        internal virtual System.Windows.Forms.RadioButton rdbFormatStandard
        {
            get
            {
                return withEventsField_rdbFormatStandard;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (withEventsField_rdbFormatStandard != null)
                {
                    withEventsField_rdbFormatStandard.CheckedChanged -= rdbFormatStandard_CheckedChanged;
                }
                withEventsField_rdbFormatStandard = value;
                if (withEventsField_rdbFormatStandard != null)
                {
                    withEventsField_rdbFormatStandard.CheckedChanged += rdbFormatStandard_CheckedChanged;
                }
            }
        }
        private System.Windows.Forms.RadioButton withEventsField_rdbFormatStandard;
        internal virtual System.Windows.Forms.TextBox txtFormatHeight
        {
            get
            {
                return withEventsField_txtFormatHeight;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (withEventsField_txtFormatHeight != null)
                {
                    withEventsField_txtFormatHeight.TextChanged -= WidthHeightChanged;
                }
                withEventsField_txtFormatHeight = value;
                if (withEventsField_txtFormatHeight != null)
                {
                    withEventsField_txtFormatHeight.TextChanged += WidthHeightChanged;
                }
            }
        }
        private System.Windows.Forms.TextBox withEventsField_txtFormatHeight;
        internal virtual System.Windows.Forms.TextBox txtFormatWidth
        {
            get
            {
                return withEventsField_txtFormatWidth;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (withEventsField_txtFormatWidth != null)
                {
                    withEventsField_txtFormatWidth.TextChanged -= WidthHeightChanged;
                }
                withEventsField_txtFormatWidth = value;
                if (withEventsField_txtFormatWidth != null)
                {
                    withEventsField_txtFormatWidth.TextChanged += WidthHeightChanged;
                }
            }
        }
        private System.Windows.Forms.TextBox withEventsField_txtFormatWidth;
        internal virtual System.Windows.Forms.ListBox lstFormat
        {
            get
            {
                return withEventsField_lstFormat;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (withEventsField_lstFormat != null)
                {
                    withEventsField_lstFormat.SelectedIndexChanged -= lstFormat_SelectedIndexChanged;
                }
                withEventsField_lstFormat = value;
                if (withEventsField_lstFormat != null)
                {
                    withEventsField_lstFormat.SelectedIndexChanged += lstFormat_SelectedIndexChanged;
                }
            }
        }
        private System.Windows.Forms.ListBox withEventsField_lstFormat;
        internal virtual System.Windows.Forms.TextBox txtBackground
        {
            get
            {
                return withEventsField_txtBackground;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (withEventsField_txtBackground != null)
                {
                    withEventsField_txtBackground.TextChanged -= txtBackground_TextChanged;
                }
                withEventsField_txtBackground = value;
                if (withEventsField_txtBackground != null)
                {
                    withEventsField_txtBackground.TextChanged += txtBackground_TextChanged;
                }
            }
        }
        private System.Windows.Forms.TextBox withEventsField_txtBackground;
        internal virtual System.Windows.Forms.Label lblBackgroundColor
        {
            get
            {
                return withEventsField_lblBackgroundColor;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (withEventsField_lblBackgroundColor != null)
                {
                    withEventsField_lblBackgroundColor.Click -= lblBackgroundColor_Click;
                }
                withEventsField_lblBackgroundColor = value;
                if (withEventsField_lblBackgroundColor != null)
                {
                    withEventsField_lblBackgroundColor.Click += lblBackgroundColor_Click;
                }
            }
        }
        private System.Windows.Forms.Label withEventsField_lblBackgroundColor;
        internal virtual System.Windows.Forms.Button btnBackgroundPic
        {
            get
            {
                return withEventsField_btnBackgroundPic;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (withEventsField_btnBackgroundPic != null)
                {
                    withEventsField_btnBackgroundPic.Click -= btnBackgroundPic_Click;
                }
                withEventsField_btnBackgroundPic = value;
                if (withEventsField_btnBackgroundPic != null)
                {
                    withEventsField_btnBackgroundPic.Click += btnBackgroundPic_Click;
                }
            }
        }
        private System.Windows.Forms.Button withEventsField_btnBackgroundPic;
        internal virtual System.Windows.Forms.Button btnPrevious
        {
            get
            {
                return withEventsField_btnPrevious;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (withEventsField_btnPrevious != null)
                {
                    withEventsField_btnPrevious.Click -= btnPrevious_Click;
                }
                withEventsField_btnPrevious = value;
                if (withEventsField_btnPrevious != null)
                {
                    withEventsField_btnPrevious.Click += btnPrevious_Click;
                }
            }
        }
        private System.Windows.Forms.Button withEventsField_btnPrevious;
        internal virtual System.Windows.Forms.Button btnNext
        {
            get
            {
                return withEventsField_btnNext;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (withEventsField_btnNext != null)
                {
                    withEventsField_btnNext.Click -= btnNext_Click;
                }
                withEventsField_btnNext = value;
                if (withEventsField_btnNext != null)
                {
                    withEventsField_btnNext.Click += btnNext_Click;
                }
            }
        }
        private System.Windows.Forms.Button withEventsField_btnNext;
        internal virtual System.Windows.Forms.Button btnCancel
        {
            get
            {
                return withEventsField_btnCancel;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (withEventsField_btnCancel != null)
                {
                    withEventsField_btnCancel.Click -= btnCancel_Click;
                }
                withEventsField_btnCancel = value;
                if (withEventsField_btnCancel != null)
                {
                    withEventsField_btnCancel.Click += btnCancel_Click;
                }
            }
        }
        private System.Windows.Forms.Button withEventsField_btnCancel;
        internal virtual System.Windows.Forms.Button btnCreatePicture
        {
            get
            {
                return withEventsField_btnCreatePicture;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (withEventsField_btnCreatePicture != null)
                {
                    withEventsField_btnCreatePicture.Click -= btnCreatePicture_Click;
                }
                withEventsField_btnCreatePicture = value;
                if (withEventsField_btnCreatePicture != null)
                {
                    withEventsField_btnCreatePicture.Click += btnCreatePicture_Click;
                }
            }
        }
        private System.Windows.Forms.Button withEventsField_btnCreatePicture;
        internal virtual System.Windows.Forms.RadioButton rdbColor
        {
            get
            {
                return withEventsField_rdbColor;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (withEventsField_rdbColor != null)
                {
                    withEventsField_rdbColor.Click -= rdbColor_CheckedChanged;
                }
                withEventsField_rdbColor = value;
                if (withEventsField_rdbColor != null)
                {
                    withEventsField_rdbColor.Click += rdbColor_CheckedChanged;
                }
            }
        }
        private System.Windows.Forms.RadioButton withEventsField_rdbColor;
        internal virtual System.Windows.Forms.RadioButton rdbPic
        {
            get
            {
                return withEventsField_rdbPic;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (withEventsField_rdbPic != null)
                {
                    withEventsField_rdbPic.Click -= rdbPic_Click;
                }
                withEventsField_rdbPic = value;
                if (withEventsField_rdbPic != null)
                {
                    withEventsField_rdbPic.Click += rdbPic_Click;
                }
            }
        }
        private System.Windows.Forms.RadioButton withEventsField_rdbPic;
        internal virtual System.Windows.Forms.PictureBox picPreview
        {
            get
            {
                return withEventsField_picPreview;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                withEventsField_picPreview = value;
            }
        }
        private System.Windows.Forms.PictureBox withEventsField_picPreview;
        internal virtual System.Windows.Forms.Label lblDesc
        {
            get
            {
                return withEventsField_lblDesc;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                withEventsField_lblDesc = value;
            }
        }
        private System.Windows.Forms.Label withEventsField_lblDesc;
        internal virtual System.Windows.Forms.PictureBox picStepTemplates
        {
            get
            {
                return withEventsField_picStepTemplates;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                withEventsField_picStepTemplates = value;
            }
        }
        private System.Windows.Forms.PictureBox withEventsField_picStepTemplates;
        internal virtual System.Windows.Forms.Label lblStepTemplates
        {
            get
            {
                return withEventsField_lblStepTemplates;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                withEventsField_lblStepTemplates = value;
            }
        }
        private System.Windows.Forms.Label withEventsField_lblStepTemplates;
        internal virtual System.Windows.Forms.GroupBox grpTemplates
        {
            get
            {
                return withEventsField_grpTemplates;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                withEventsField_grpTemplates = value;
            }
        }
        private System.Windows.Forms.GroupBox withEventsField_grpTemplates;
        internal virtual System.Windows.Forms.ToolTip tooltip
        {
            get
            {
                return withEventsField_tooltip;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                withEventsField_tooltip = value;
            }
        }
        private System.Windows.Forms.ToolTip withEventsField_tooltip;
        internal virtual System.Windows.Forms.PictureBox picInfo
        {
            get
            {
                return withEventsField_picInfo;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                withEventsField_picInfo = value;
            }
        }
        private System.Windows.Forms.PictureBox withEventsField_picInfo;
        internal virtual System.Windows.Forms.CheckBox chkMenu
        {
            get
            {
                return withEventsField_chkMenu;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (withEventsField_chkMenu != null)
                {
                    withEventsField_chkMenu.MouseEnter -= chkMenu_MouseEnter;
                }
                withEventsField_chkMenu = value;
                if (withEventsField_chkMenu != null)
                {
                    withEventsField_chkMenu.MouseEnter += chkMenu_MouseEnter;
                }
            }
        }
        private System.Windows.Forms.CheckBox withEventsField_chkMenu;
        internal virtual System.Windows.Forms.CheckBox chkEndApplication
        {
            get
            {
                return withEventsField_chkEndApplication;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (withEventsField_chkEndApplication != null)
                {
                    withEventsField_chkEndApplication.MouseEnter -= chkEndApplication_MouseEnter;
                }
                withEventsField_chkEndApplication = value;
                if (withEventsField_chkEndApplication != null)
                {
                    withEventsField_chkEndApplication.MouseEnter += chkEndApplication_MouseEnter;
                }
            }
        }
        private System.Windows.Forms.CheckBox withEventsField_chkEndApplication;
        internal virtual System.Windows.Forms.Button btnSetResolution
        {
            get
            {
                return withEventsField_btnSetResolution;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (withEventsField_btnSetResolution != null)
                {
                    withEventsField_btnSetResolution.Click -= btnSetResolution_Click;
                }
                withEventsField_btnSetResolution = value;
                if (withEventsField_btnSetResolution != null)
                {
                    withEventsField_btnSetResolution.Click += btnSetResolution_Click;
                }
            }
        }
        private System.Windows.Forms.Button withEventsField_btnSetResolution;
        internal virtual System.Windows.Forms.Label lblSecondaryColor
        {
            get
            {
                return withEventsField_lblSecondaryColor;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (withEventsField_lblSecondaryColor != null)
                {
                    withEventsField_lblSecondaryColor.Click -= lblSecondaryColor_Click;
                }
                withEventsField_lblSecondaryColor = value;
                if (withEventsField_lblSecondaryColor != null)
                {
                    withEventsField_lblSecondaryColor.Click += lblSecondaryColor_Click;
                }
            }
        }
        private System.Windows.Forms.Label withEventsField_lblSecondaryColor;
        internal virtual System.Windows.Forms.RadioButton rdbGradientNone
        {
            get
            {
                return withEventsField_rdbGradientNone;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (withEventsField_rdbGradientNone != null)
                {
                    withEventsField_rdbGradientNone.CheckedChanged -= rdbGradientNone_CheckedChanged;
                }
                withEventsField_rdbGradientNone = value;
                if (withEventsField_rdbGradientNone != null)
                {
                    withEventsField_rdbGradientNone.CheckedChanged += rdbGradientNone_CheckedChanged;
                }
            }
        }
        private System.Windows.Forms.RadioButton withEventsField_rdbGradientNone;
        internal virtual System.Windows.Forms.RadioButton rdbGradientDiagonal2
        {
            get
            {
                return withEventsField_rdbGradientDiagonal2;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (withEventsField_rdbGradientDiagonal2 != null)
                {
                    withEventsField_rdbGradientDiagonal2.CheckedChanged -= rdbGradientDiagonal2_CheckedChanged;
                }
                withEventsField_rdbGradientDiagonal2 = value;
                if (withEventsField_rdbGradientDiagonal2 != null)
                {
                    withEventsField_rdbGradientDiagonal2.CheckedChanged += rdbGradientDiagonal2_CheckedChanged;
                }
            }
        }
        private System.Windows.Forms.RadioButton withEventsField_rdbGradientDiagonal2;
        internal virtual System.Windows.Forms.RadioButton rdbGradientDiagonal1
        {
            get
            {
                return withEventsField_rdbGradientDiagonal1;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (withEventsField_rdbGradientDiagonal1 != null)
                {
                    withEventsField_rdbGradientDiagonal1.CheckedChanged -= rdbGradientDiagonal1_CheckedChanged;
                }
                withEventsField_rdbGradientDiagonal1 = value;
                if (withEventsField_rdbGradientDiagonal1 != null)
                {
                    withEventsField_rdbGradientDiagonal1.CheckedChanged += rdbGradientDiagonal1_CheckedChanged;
                }
            }
        }
        private System.Windows.Forms.RadioButton withEventsField_rdbGradientDiagonal1;
        internal virtual System.Windows.Forms.RadioButton rdbGradientVertical
        {
            get
            {
                return withEventsField_rdbGradientVertical;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (withEventsField_rdbGradientVertical != null)
                {
                    withEventsField_rdbGradientVertical.CheckedChanged -= rdbGradientVertical_CheckedChanged;
                }
                withEventsField_rdbGradientVertical = value;
                if (withEventsField_rdbGradientVertical != null)
                {
                    withEventsField_rdbGradientVertical.CheckedChanged += rdbGradientVertical_CheckedChanged;
                }
            }
        }
        private System.Windows.Forms.RadioButton withEventsField_rdbGradientVertical;
        internal virtual System.Windows.Forms.RadioButton rdbGradientHorizontal
        {
            get
            {
                return withEventsField_rdbGradientHorizontal;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (withEventsField_rdbGradientHorizontal != null)
                {
                    withEventsField_rdbGradientHorizontal.CheckedChanged -= rdbGradientHorizontal_CheckedChanged;
                }
                withEventsField_rdbGradientHorizontal = value;
                if (withEventsField_rdbGradientHorizontal != null)
                {
                    withEventsField_rdbGradientHorizontal.CheckedChanged += rdbGradientHorizontal_CheckedChanged;
                }
            }
        }
        private System.Windows.Forms.RadioButton withEventsField_rdbGradientHorizontal;
        internal virtual System.Windows.Forms.Label lblGradient
        {
            get
            {
                return withEventsField_lblGradient;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                withEventsField_lblGradient = value;
            }
        }
        private System.Windows.Forms.Label withEventsField_lblGradient;
        internal virtual System.Windows.Forms.Label lblSecondary
        {
            get
            {
                return withEventsField_lblSecondary;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                withEventsField_lblSecondary = value;
            }
        }
        private System.Windows.Forms.Label withEventsField_lblSecondary;
        internal virtual System.Windows.Forms.Label lblPrimary
        {
            get
            {
                return withEventsField_lblPrimary;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                withEventsField_lblPrimary = value;
            }
        }
        private System.Windows.Forms.Label withEventsField_lblPrimary;
        internal virtual System.Windows.Forms.Panel pnlGradients
        {
            get
            {
                return withEventsField_pnlGradients;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                withEventsField_pnlGradients = value;
            }
        }
        private System.Windows.Forms.Panel withEventsField_pnlGradients;
        internal virtual System.Windows.Forms.GroupBox grpImgMode
        {
            get
            {
                return withEventsField_grpImgMode;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                withEventsField_grpImgMode = value;
            }
        }
        private System.Windows.Forms.GroupBox withEventsField_grpImgMode;
        internal virtual System.Windows.Forms.RadioButton rdbAdjustSize
        {
            get
            {
                return withEventsField_rdbAdjustSize;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (withEventsField_rdbAdjustSize != null)
                {
                    withEventsField_rdbAdjustSize.CheckedChanged -= rdbAdjustSize_CheckedChanged;
                }
                withEventsField_rdbAdjustSize = value;
                if (withEventsField_rdbAdjustSize != null)
                {
                    withEventsField_rdbAdjustSize.CheckedChanged += rdbAdjustSize_CheckedChanged;
                }
            }
        }
        private System.Windows.Forms.RadioButton withEventsField_rdbAdjustSize;
        internal virtual System.Windows.Forms.RadioButton rdbKeepSize
        {
            get
            {
                return withEventsField_rdbKeepSize;
            }
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (withEventsField_rdbKeepSize != null)
                {
                    withEventsField_rdbKeepSize.CheckedChanged -= rdbKeepSize_CheckedChanged;
                }
                withEventsField_rdbKeepSize = value;
                if (withEventsField_rdbKeepSize != null)
                {
                    withEventsField_rdbKeepSize.CheckedChanged += rdbKeepSize_CheckedChanged;
                }
            }
        }
        private System.Windows.Forms.RadioButton withEventsField_rdbKeepSize;
    }
}
