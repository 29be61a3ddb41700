using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace ValvoTra
{
    [Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class frmOption_AdminTool : System.Windows.Forms.Form
    {

        [System.Diagnostics.DebuggerNonUserCode()]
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

        private System.ComponentModel.IContainer components;
        // HINWEIS: Die folgende Prozedur ist für den Windows Form-Designer erforderlich
        // Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
        // Das Bearbeiten mit dem Code-Editor ist nicht möglich.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this._tabAdminTool = new System.Windows.Forms.TabControl();
            this._tabAllgemein = new System.Windows.Forms.TabPage();
            this._grpAllg = new System.Windows.Forms.GroupBox();
            this._picCheck = new System.Windows.Forms.PictureBox();
            this._chkSkipPrompt = new System.Windows.Forms.CheckBox();
            this._btnSelect = new System.Windows.Forms.Button();
            this._btnSelect.Click += new System.EventHandler(this.btnSelect_Click);
            this._txtAdminProt = new System.Windows.Forms.TextBox();
            this._lblAdminProt = new System.Windows.Forms.Label();
            this._txtPass = new System.Windows.Forms.TextBox();
            this._lblPass = new System.Windows.Forms.Label();
            this._cmbTime = new System.Windows.Forms.ComboBox();
            this._rdbDaily = new System.Windows.Forms.RadioButton();
            this._rdbMan = new System.Windows.Forms.RadioButton();
            this._lblCheck = new System.Windows.Forms.Label();
            this._tabLOG = new System.Windows.Forms.TabPage();
            this._gr = new System.Windows.Forms.GroupBox();
            this._Label1 = new System.Windows.Forms.Label();
            this._tabMeldeSystem = new System.Windows.Forms.TabPage();
            this._GroupBox1 = new System.Windows.Forms.GroupBox();
            this._Label3 = new System.Windows.Forms.Label();
            this._tabSegment1 = new System.Windows.Forms.TabPage();
            this._GroupBox2 = new System.Windows.Forms.GroupBox();
            this._Label4 = new System.Windows.Forms.Label();
            this._tabSegment2 = new System.Windows.Forms.TabPage();
            this._GroupBox3 = new System.Windows.Forms.GroupBox();
            this._Label5 = new System.Windows.Forms.Label();
            this._tabSegment3 = new System.Windows.Forms.TabPage();
            this._GroupBox4 = new System.Windows.Forms.GroupBox();
            this._Label6 = new System.Windows.Forms.Label();
            this._tabSegment4 = new System.Windows.Forms.TabPage();
            this._GroupBox5 = new System.Windows.Forms.GroupBox();
            this._Label7 = new System.Windows.Forms.Label();
            this._tabSegment5 = new System.Windows.Forms.TabPage();
            this._GroupBox6 = new System.Windows.Forms.GroupBox();
            this._Label8 = new System.Windows.Forms.Label();
            this._tabSegment6 = new System.Windows.Forms.TabPage();
            this._GroupBox7 = new System.Windows.Forms.GroupBox();
            this._Label9 = new System.Windows.Forms.Label();
            this._tabSegment7 = new System.Windows.Forms.TabPage();
            this._GroupBox8 = new System.Windows.Forms.GroupBox();
            this._Label10 = new System.Windows.Forms.Label();
            this._tabSegment8 = new System.Windows.Forms.TabPage();
            this._GroupBox9 = new System.Windows.Forms.GroupBox();
            this._Label11 = new System.Windows.Forms.Label();
            this._tabSegment9 = new System.Windows.Forms.TabPage();
            this._GroupBox10 = new System.Windows.Forms.GroupBox();
            this._Label12 = new System.Windows.Forms.Label();
            this._tabSegment10 = new System.Windows.Forms.TabPage();
            this._GroupBox11 = new System.Windows.Forms.GroupBox();
            this._Label13 = new System.Windows.Forms.Label();
            this._tabSegment11 = new System.Windows.Forms.TabPage();
            this._GroupBox12 = new System.Windows.Forms.GroupBox();
            this._Label14 = new System.Windows.Forms.Label();
            this._tabSegment12 = new System.Windows.Forms.TabPage();
            this._GroupBox13 = new System.Windows.Forms.GroupBox();
            this._Label15 = new System.Windows.Forms.Label();
            this._tabSegment13 = new System.Windows.Forms.TabPage();
            this._GroupBox14 = new System.Windows.Forms.GroupBox();
            this._Label16 = new System.Windows.Forms.Label();
            this._btnHelp = new System.Windows.Forms.Button();
            this._btnProt = new System.Windows.Forms.Button();
            this._btnTrash = new System.Windows.Forms.Button();
            this._btnCancel = new System.Windows.Forms.Button();
            this._btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            this._tabSegment14 = new System.Windows.Forms.TabPage();
            this._GroupBox15 = new System.Windows.Forms.GroupBox();
            this._Label17 = new System.Windows.Forms.Label();
            this._tabSegment15 = new System.Windows.Forms.TabPage();
            this._GroupBox16 = new System.Windows.Forms.GroupBox();
            this._Label18 = new System.Windows.Forms.Label();
            this._tabSegment16 = new System.Windows.Forms.TabPage();
            this._GroupBox17 = new System.Windows.Forms.GroupBox();
            this._Label19 = new System.Windows.Forms.Label();
            this._Label2 = new System.Windows.Forms.Label();
            this._ofdFile = new System.Windows.Forms.OpenFileDialog();
            this._tabAdminTool.SuspendLayout();
            this._tabAllgemein.SuspendLayout();
            this._grpAllg.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)this._picCheck).BeginInit();
            this._tabLOG.SuspendLayout();
            this._gr.SuspendLayout();
            this._tabMeldeSystem.SuspendLayout();
            this._GroupBox1.SuspendLayout();
            this._tabSegment1.SuspendLayout();
            this._GroupBox2.SuspendLayout();
            this._tabSegment2.SuspendLayout();
            this._GroupBox3.SuspendLayout();
            this._tabSegment3.SuspendLayout();
            this._GroupBox4.SuspendLayout();
            this._tabSegment4.SuspendLayout();
            this._GroupBox5.SuspendLayout();
            this._tabSegment5.SuspendLayout();
            this._GroupBox6.SuspendLayout();
            this._tabSegment6.SuspendLayout();
            this._GroupBox7.SuspendLayout();
            this._tabSegment7.SuspendLayout();
            this._GroupBox8.SuspendLayout();
            this._tabSegment8.SuspendLayout();
            this._GroupBox9.SuspendLayout();
            this._tabSegment9.SuspendLayout();
            this._GroupBox10.SuspendLayout();
            this._tabSegment10.SuspendLayout();
            this._GroupBox11.SuspendLayout();
            this._tabSegment11.SuspendLayout();
            this._GroupBox12.SuspendLayout();
            this._tabSegment12.SuspendLayout();
            this._GroupBox13.SuspendLayout();
            this._tabSegment13.SuspendLayout();
            this._GroupBox14.SuspendLayout();
            this._tabSegment14.SuspendLayout();
            this._GroupBox15.SuspendLayout();
            this._tabSegment15.SuspendLayout();
            this._GroupBox16.SuspendLayout();
            this._tabSegment16.SuspendLayout();
            this._GroupBox17.SuspendLayout();
            this.SuspendLayout();
            // 
            // tabAdminTool
            // 
            this._tabAdminTool.Controls.Add(this._tabAllgemein);
            this._tabAdminTool.Controls.Add(this._tabLOG);
            this._tabAdminTool.Controls.Add(this._tabMeldeSystem);
            this._tabAdminTool.Controls.Add(this._tabSegment1);
            this._tabAdminTool.Controls.Add(this._tabSegment2);
            this._tabAdminTool.Controls.Add(this._tabSegment3);
            this._tabAdminTool.Controls.Add(this._tabSegment4);
            this._tabAdminTool.Controls.Add(this._tabSegment5);
            this._tabAdminTool.Controls.Add(this._tabSegment6);
            this._tabAdminTool.Controls.Add(this._tabSegment7);
            this._tabAdminTool.Controls.Add(this._tabSegment8);
            this._tabAdminTool.Controls.Add(this._tabSegment9);
            this._tabAdminTool.Controls.Add(this._tabSegment10);
            this._tabAdminTool.Controls.Add(this._tabSegment11);
            this._tabAdminTool.Controls.Add(this._tabSegment12);
            this._tabAdminTool.Controls.Add(this._tabSegment13);
            this._tabAdminTool.Controls.Add(this._tabSegment14);
            this._tabAdminTool.Controls.Add(this._tabSegment15);
            this._tabAdminTool.Controls.Add(this._tabSegment16);
            this._tabAdminTool.Location = new System.Drawing.Point(8, 68);
            this._tabAdminTool.Name = "tabAdminTool";
            this._tabAdminTool.SelectedIndex = 0;
            this._tabAdminTool.Size = new System.Drawing.Size(545, 372);
            this._tabAdminTool.TabIndex = 0;
            // 
            // tabAllgemein
            // 
            this._tabAllgemein.Controls.Add(this._grpAllg);
            this._tabAllgemein.Location = new System.Drawing.Point(4, 22);
            this._tabAllgemein.Name = "tabAllgemein";
            this._tabAllgemein.Padding = new System.Windows.Forms.Padding(3);
            this._tabAllgemein.Size = new System.Drawing.Size(537, 346);
            this._tabAllgemein.TabIndex = 0;
            this._tabAllgemein.Text = "*frmOption_AdminTool_tabAllg";
            this._tabAllgemein.UseVisualStyleBackColor = true;
            // 
            // grpAllg
            // 
            this._grpAllg.Controls.Add(this._picCheck);
            this._grpAllg.Controls.Add(this._chkSkipPrompt);
            this._grpAllg.Controls.Add(this._btnSelect);
            this._grpAllg.Controls.Add(this._txtAdminProt);
            this._grpAllg.Controls.Add(this._lblAdminProt);
            this._grpAllg.Controls.Add(this._txtPass);
            this._grpAllg.Controls.Add(this._lblPass);
            this._grpAllg.Controls.Add(this._cmbTime);
            this._grpAllg.Controls.Add(this._rdbDaily);
            this._grpAllg.Controls.Add(this._rdbMan);
            this._grpAllg.Controls.Add(this._lblCheck);
            this._grpAllg.Location = new System.Drawing.Point(13, 11);
            this._grpAllg.Name = "grpAllg";
            this._grpAllg.Size = new System.Drawing.Size(518, 218);
            this._grpAllg.TabIndex = 0;
            this._grpAllg.TabStop = false;
            // 
            // picCheck
            // 
            this._picCheck.Location = new System.Drawing.Point(37, 50);
            this._picCheck.Name = "picCheck";
            this._picCheck.Size = new System.Drawing.Size(62, 46);
            this._picCheck.TabIndex = 10;
            this._picCheck.TabStop = false;
            // 
            // chkSkipPrompt
            // 
            this._chkSkipPrompt.AutoSize = true;
            this._chkSkipPrompt.Location = new System.Drawing.Point(139, 179);
            this._chkSkipPrompt.Name = "chkSkipPrompt";
            this._chkSkipPrompt.Size = new System.Drawing.Size(201, 17);
            this._chkSkipPrompt.TabIndex = 9;
            this._chkSkipPrompt.Text = "*frmOption_AdminTool_lblSkipPrompt";
            this._chkSkipPrompt.UseVisualStyleBackColor = true;
            // 
            // btnSelect
            // 
            this._btnSelect.Location = new System.Drawing.Point(434, 144);
            this._btnSelect.Name = "btnSelect";
            this._btnSelect.Size = new System.Drawing.Size(49, 21);
            this._btnSelect.TabIndex = 8;
            this._btnSelect.Text = "...";
            this._btnSelect.UseVisualStyleBackColor = true;
            // 
            // txtAdminProt
            // 
            this._txtAdminProt.Location = new System.Drawing.Point(139, 144);
            this._txtAdminProt.Name = "txtAdminProt";
            this._txtAdminProt.Size = new System.Drawing.Size(278, 20);
            this._txtAdminProt.TabIndex = 7;
            // 
            // lblAdminProt
            // 
            this._lblAdminProt.AutoSize = true;
            this._lblAdminProt.Location = new System.Drawing.Point(29, 147);
            this._lblAdminProt.Name = "lblAdminProt";
            this._lblAdminProt.Size = new System.Drawing.Size(176, 13);
            this._lblAdminProt.TabIndex = 6;
            this._lblAdminProt.Text = "*frmOption_AdminTool_lblAdminProt";
            // 
            // txtPass
            // 
            this._txtPass.Location = new System.Drawing.Point(332, 77);
            this._txtPass.Name = "txtPass";
            this._txtPass.Size = new System.Drawing.Size(151, 20);
            this._txtPass.TabIndex = 5;
            // 
            // lblPass
            // 
            this._lblPass.AutoSize = true;
            this._lblPass.Location = new System.Drawing.Point(253, 80);
            this._lblPass.Name = "lblPass";
            this._lblPass.Size = new System.Drawing.Size(151, 13);
            this._lblPass.TabIndex = 4;
            this._lblPass.Text = "*frmOption_AdminTool_lblPass";
            // 
            // cmbTime
            // 
            this._cmbTime.FormattingEnabled = true;
            this._cmbTime.Location = new System.Drawing.Point(256, 43);
            this._cmbTime.Name = "cmbTime";
            this._cmbTime.Size = new System.Drawing.Size(73, 21);
            this._cmbTime.TabIndex = 3;
            // 
            // rdbDaily
            // 
            this._rdbDaily.AutoSize = true;
            this._rdbDaily.Location = new System.Drawing.Point(139, 44);
            this._rdbDaily.Name = "rdbDaily";
            this._rdbDaily.Size = new System.Drawing.Size(174, 17);
            this._rdbDaily.TabIndex = 2;
            this._rdbDaily.TabStop = true;
            this._rdbDaily.Text = "*frmOption_AdminTool_rdbDaily";
            this._rdbDaily.UseVisualStyleBackColor = true;
            // 
            // rdbMan
            // 
            this._rdbMan.AutoSize = true;
            this._rdbMan.Location = new System.Drawing.Point(139, 21);
            this._rdbMan.Name = "rdbMan";
            this._rdbMan.Size = new System.Drawing.Size(172, 17);
            this._rdbMan.TabIndex = 1;
            this._rdbMan.TabStop = true;
            this._rdbMan.Text = "*frmOption_AdminTool_rdbMan";
            this._rdbMan.UseVisualStyleBackColor = true;
            // 
            // lblCheck
            // 
            this._lblCheck.AutoSize = true;
            this._lblCheck.Location = new System.Drawing.Point(29, 25);
            this._lblCheck.Name = "lblCheck";
            this._lblCheck.Size = new System.Drawing.Size(159, 13);
            this._lblCheck.TabIndex = 0;
            this._lblCheck.Text = "*frmOption_AdminTool_lblCheck";
            // 
            // tabLOG
            // 
            this._tabLOG.Controls.Add(this._gr);
            this._tabLOG.Location = new System.Drawing.Point(4, 22);
            this._tabLOG.Name = "tabLOG";
            this._tabLOG.Padding = new System.Windows.Forms.Padding(3);
            this._tabLOG.Size = new System.Drawing.Size(537, 346);
            this._tabLOG.TabIndex = 1;
            this._tabLOG.Text = "*frmOption_AdminTool_tabLOG";
            this._tabLOG.UseVisualStyleBackColor = true;
            // 
            // gr
            // 
            this._gr.Controls.Add(this._Label1);
            this._gr.Location = new System.Drawing.Point(10, 265);
            this._gr.Name = "gr";
            this._gr.Size = new System.Drawing.Size(519, 67);
            this._gr.TabIndex = 0;
            this._gr.TabStop = false;
            // 
            // Label1
            // 
            this._Label1.AutoSize = true;
            this._Label1.Location = new System.Drawing.Point(237, 27);
            this._Label1.Name = "Label1";
            this._Label1.Size = new System.Drawing.Size(39, 13);
            this._Label1.TabIndex = 0;
            this._Label1.Text = "Label1";
            // 
            // tabMeldeSystem
            // 
            this._tabMeldeSystem.Controls.Add(this._GroupBox1);
            this._tabMeldeSystem.Location = new System.Drawing.Point(4, 22);
            this._tabMeldeSystem.Name = "tabMeldeSystem";
            this._tabMeldeSystem.Padding = new System.Windows.Forms.Padding(3);
            this._tabMeldeSystem.Size = new System.Drawing.Size(537, 346);
            this._tabMeldeSystem.TabIndex = 2;
            this._tabMeldeSystem.Text = "*frmOption_AdminTool_tabMeldeSys";
            this._tabMeldeSystem.UseVisualStyleBackColor = true;
            // 
            // GroupBox1
            // 
            this._GroupBox1.Controls.Add(this._Label3);
            this._GroupBox1.Location = new System.Drawing.Point(10, 265);
            this._GroupBox1.Name = "GroupBox1";
            this._GroupBox1.Size = new System.Drawing.Size(519, 67);
            this._GroupBox1.TabIndex = 1;
            this._GroupBox1.TabStop = false;
            // 
            // Label3
            // 
            this._Label3.AutoSize = true;
            this._Label3.Location = new System.Drawing.Point(237, 27);
            this._Label3.Name = "Label3";
            this._Label3.Size = new System.Drawing.Size(39, 13);
            this._Label3.TabIndex = 0;
            this._Label3.Text = "Label3";
            // 
            // tabSegment1
            // 
            this._tabSegment1.Controls.Add(this._GroupBox2);
            this._tabSegment1.Location = new System.Drawing.Point(4, 22);
            this._tabSegment1.Name = "tabSegment1";
            this._tabSegment1.Padding = new System.Windows.Forms.Padding(3);
            this._tabSegment1.Size = new System.Drawing.Size(537, 346);
            this._tabSegment1.TabIndex = 3;
            this._tabSegment1.Text = "*frmOption_AdminTool_tabSeg1";
            this._tabSegment1.UseVisualStyleBackColor = true;
            // 
            // GroupBox2
            // 
            this._GroupBox2.Controls.Add(this._Label4);
            this._GroupBox2.Location = new System.Drawing.Point(10, 265);
            this._GroupBox2.Name = "GroupBox2";
            this._GroupBox2.Size = new System.Drawing.Size(519, 67);
            this._GroupBox2.TabIndex = 1;
            this._GroupBox2.TabStop = false;
            // 
            // Label4
            // 
            this._Label4.AutoSize = true;
            this._Label4.Location = new System.Drawing.Point(237, 27);
            this._Label4.Name = "Label4";
            this._Label4.Size = new System.Drawing.Size(39, 13);
            this._Label4.TabIndex = 0;
            this._Label4.Text = "Label4";
            // 
            // tabSegment2
            // 
            this._tabSegment2.Controls.Add(this._GroupBox3);
            this._tabSegment2.Location = new System.Drawing.Point(4, 22);
            this._tabSegment2.Name = "tabSegment2";
            this._tabSegment2.Padding = new System.Windows.Forms.Padding(3);
            this._tabSegment2.Size = new System.Drawing.Size(537, 346);
            this._tabSegment2.TabIndex = 4;
            this._tabSegment2.Text = "*frmOption_AdminTool_tabSeg2";
            this._tabSegment2.UseVisualStyleBackColor = true;
            // 
            // GroupBox3
            // 
            this._GroupBox3.Controls.Add(this._Label5);
            this._GroupBox3.Location = new System.Drawing.Point(10, 265);
            this._GroupBox3.Name = "GroupBox3";
            this._GroupBox3.Size = new System.Drawing.Size(519, 67);
            this._GroupBox3.TabIndex = 1;
            this._GroupBox3.TabStop = false;
            // 
            // Label5
            // 
            this._Label5.AutoSize = true;
            this._Label5.Location = new System.Drawing.Point(237, 27);
            this._Label5.Name = "Label5";
            this._Label5.Size = new System.Drawing.Size(39, 13);
            this._Label5.TabIndex = 0;
            this._Label5.Text = "Label5";
            // 
            // tabSegment3
            // 
            this._tabSegment3.Controls.Add(this._GroupBox4);
            this._tabSegment3.Location = new System.Drawing.Point(4, 22);
            this._tabSegment3.Name = "tabSegment3";
            this._tabSegment3.Padding = new System.Windows.Forms.Padding(3);
            this._tabSegment3.Size = new System.Drawing.Size(537, 346);
            this._tabSegment3.TabIndex = 5;
            this._tabSegment3.Text = "*frmOption_AdminTool_tabSeg3";
            this._tabSegment3.UseVisualStyleBackColor = true;
            // 
            // GroupBox4
            // 
            this._GroupBox4.Controls.Add(this._Label6);
            this._GroupBox4.Location = new System.Drawing.Point(10, 265);
            this._GroupBox4.Name = "GroupBox4";
            this._GroupBox4.Size = new System.Drawing.Size(519, 67);
            this._GroupBox4.TabIndex = 1;
            this._GroupBox4.TabStop = false;
            // 
            // Label6
            // 
            this._Label6.AutoSize = true;
            this._Label6.Location = new System.Drawing.Point(237, 27);
            this._Label6.Name = "Label6";
            this._Label6.Size = new System.Drawing.Size(39, 13);
            this._Label6.TabIndex = 0;
            this._Label6.Text = "Label6";
            // 
            // tabSegment4
            // 
            this._tabSegment4.Controls.Add(this._GroupBox5);
            this._tabSegment4.Location = new System.Drawing.Point(4, 22);
            this._tabSegment4.Name = "tabSegment4";
            this._tabSegment4.Padding = new System.Windows.Forms.Padding(3);
            this._tabSegment4.Size = new System.Drawing.Size(537, 346);
            this._tabSegment4.TabIndex = 6;
            this._tabSegment4.Text = "*frmOption_AdminTool_tabSeg4";
            this._tabSegment4.UseVisualStyleBackColor = true;
            // 
            // GroupBox5
            // 
            this._GroupBox5.Controls.Add(this._Label7);
            this._GroupBox5.Location = new System.Drawing.Point(10, 265);
            this._GroupBox5.Name = "GroupBox5";
            this._GroupBox5.Size = new System.Drawing.Size(519, 67);
            this._GroupBox5.TabIndex = 1;
            this._GroupBox5.TabStop = false;
            // 
            // Label7
            // 
            this._Label7.AutoSize = true;
            this._Label7.Location = new System.Drawing.Point(237, 27);
            this._Label7.Name = "Label7";
            this._Label7.Size = new System.Drawing.Size(39, 13);
            this._Label7.TabIndex = 0;
            this._Label7.Text = "Label7";
            // 
            // tabSegment5
            // 
            this._tabSegment5.Controls.Add(this._GroupBox6);
            this._tabSegment5.Location = new System.Drawing.Point(4, 22);
            this._tabSegment5.Name = "tabSegment5";
            this._tabSegment5.Padding = new System.Windows.Forms.Padding(3);
            this._tabSegment5.Size = new System.Drawing.Size(537, 346);
            this._tabSegment5.TabIndex = 7;
            this._tabSegment5.Text = "*frmOption_AdminTool_tabSeg5";
            this._tabSegment5.UseVisualStyleBackColor = true;
            // 
            // GroupBox6
            // 
            this._GroupBox6.Controls.Add(this._Label8);
            this._GroupBox6.Location = new System.Drawing.Point(10, 265);
            this._GroupBox6.Name = "GroupBox6";
            this._GroupBox6.Size = new System.Drawing.Size(519, 67);
            this._GroupBox6.TabIndex = 1;
            this._GroupBox6.TabStop = false;
            // 
            // Label8
            // 
            this._Label8.AutoSize = true;
            this._Label8.Location = new System.Drawing.Point(237, 27);
            this._Label8.Name = "Label8";
            this._Label8.Size = new System.Drawing.Size(39, 13);
            this._Label8.TabIndex = 0;
            this._Label8.Text = "Label8";
            // 
            // tabSegment6
            // 
            this._tabSegment6.Controls.Add(this._GroupBox7);
            this._tabSegment6.Location = new System.Drawing.Point(4, 22);
            this._tabSegment6.Name = "tabSegment6";
            this._tabSegment6.Padding = new System.Windows.Forms.Padding(3);
            this._tabSegment6.Size = new System.Drawing.Size(537, 346);
            this._tabSegment6.TabIndex = 8;
            this._tabSegment6.Text = "*frmOption_AdminTool_tabSeg6";
            this._tabSegment6.UseVisualStyleBackColor = true;
            // 
            // GroupBox7
            // 
            this._GroupBox7.Controls.Add(this._Label9);
            this._GroupBox7.Location = new System.Drawing.Point(10, 265);
            this._GroupBox7.Name = "GroupBox7";
            this._GroupBox7.Size = new System.Drawing.Size(519, 67);
            this._GroupBox7.TabIndex = 1;
            this._GroupBox7.TabStop = false;
            // 
            // Label9
            // 
            this._Label9.AutoSize = true;
            this._Label9.Location = new System.Drawing.Point(237, 27);
            this._Label9.Name = "Label9";
            this._Label9.Size = new System.Drawing.Size(39, 13);
            this._Label9.TabIndex = 0;
            this._Label9.Text = "Label9";
            // 
            // tabSegment7
            // 
            this._tabSegment7.Controls.Add(this._GroupBox8);
            this._tabSegment7.Location = new System.Drawing.Point(4, 22);
            this._tabSegment7.Name = "tabSegment7";
            this._tabSegment7.Padding = new System.Windows.Forms.Padding(3);
            this._tabSegment7.Size = new System.Drawing.Size(537, 346);
            this._tabSegment7.TabIndex = 9;
            this._tabSegment7.Text = "*frmOption_AdminTool_tabSeg7";
            this._tabSegment7.UseVisualStyleBackColor = true;
            // 
            // GroupBox8
            // 
            this._GroupBox8.Controls.Add(this._Label10);
            this._GroupBox8.Location = new System.Drawing.Point(10, 265);
            this._GroupBox8.Name = "GroupBox8";
            this._GroupBox8.Size = new System.Drawing.Size(519, 67);
            this._GroupBox8.TabIndex = 1;
            this._GroupBox8.TabStop = false;
            // 
            // Label10
            // 
            this._Label10.AutoSize = true;
            this._Label10.Location = new System.Drawing.Point(237, 27);
            this._Label10.Name = "Label10";
            this._Label10.Size = new System.Drawing.Size(45, 13);
            this._Label10.TabIndex = 0;
            this._Label10.Text = "Label10";
            // 
            // tabSegment8
            // 
            this._tabSegment8.Controls.Add(this._GroupBox9);
            this._tabSegment8.Location = new System.Drawing.Point(4, 22);
            this._tabSegment8.Name = "tabSegment8";
            this._tabSegment8.Padding = new System.Windows.Forms.Padding(3);
            this._tabSegment8.Size = new System.Drawing.Size(537, 346);
            this._tabSegment8.TabIndex = 10;
            this._tabSegment8.Text = "*frmOption_AdminTool_tabSeg8";
            this._tabSegment8.UseVisualStyleBackColor = true;
            // 
            // GroupBox9
            // 
            this._GroupBox9.Controls.Add(this._Label11);
            this._GroupBox9.Location = new System.Drawing.Point(10, 265);
            this._GroupBox9.Name = "GroupBox9";
            this._GroupBox9.Size = new System.Drawing.Size(519, 67);
            this._GroupBox9.TabIndex = 1;
            this._GroupBox9.TabStop = false;
            // 
            // Label11
            // 
            this._Label11.AutoSize = true;
            this._Label11.Location = new System.Drawing.Point(237, 27);
            this._Label11.Name = "Label11";
            this._Label11.Size = new System.Drawing.Size(45, 13);
            this._Label11.TabIndex = 0;
            this._Label11.Text = "Label11";
            // 
            // tabSegment9
            // 
            this._tabSegment9.Controls.Add(this._GroupBox10);
            this._tabSegment9.Location = new System.Drawing.Point(4, 22);
            this._tabSegment9.Name = "tabSegment9";
            this._tabSegment9.Padding = new System.Windows.Forms.Padding(3);
            this._tabSegment9.Size = new System.Drawing.Size(537, 346);
            this._tabSegment9.TabIndex = 11;
            this._tabSegment9.Text = "*frmOption_AdminTool_tabSeg9";
            this._tabSegment9.UseVisualStyleBackColor = true;
            // 
            // GroupBox10
            // 
            this._GroupBox10.Controls.Add(this._Label12);
            this._GroupBox10.Location = new System.Drawing.Point(10, 265);
            this._GroupBox10.Name = "GroupBox10";
            this._GroupBox10.Size = new System.Drawing.Size(519, 67);
            this._GroupBox10.TabIndex = 1;
            this._GroupBox10.TabStop = false;
            // 
            // Label12
            // 
            this._Label12.AutoSize = true;
            this._Label12.Location = new System.Drawing.Point(237, 27);
            this._Label12.Name = "Label12";
            this._Label12.Size = new System.Drawing.Size(45, 13);
            this._Label12.TabIndex = 0;
            this._Label12.Text = "Label12";
            // 
            // tabSegment10
            // 
            this._tabSegment10.Controls.Add(this._GroupBox11);
            this._tabSegment10.Location = new System.Drawing.Point(4, 22);
            this._tabSegment10.Name = "tabSegment10";
            this._tabSegment10.Padding = new System.Windows.Forms.Padding(3);
            this._tabSegment10.Size = new System.Drawing.Size(537, 346);
            this._tabSegment10.TabIndex = 12;
            this._tabSegment10.Text = "*frmOption_AdminTool_tabSeg10";
            this._tabSegment10.UseVisualStyleBackColor = true;
            // 
            // GroupBox11
            // 
            this._GroupBox11.Controls.Add(this._Label13);
            this._GroupBox11.Location = new System.Drawing.Point(10, 265);
            this._GroupBox11.Name = "GroupBox11";
            this._GroupBox11.Size = new System.Drawing.Size(519, 67);
            this._GroupBox11.TabIndex = 1;
            this._GroupBox11.TabStop = false;
            // 
            // Label13
            // 
            this._Label13.AutoSize = true;
            this._Label13.Location = new System.Drawing.Point(237, 27);
            this._Label13.Name = "Label13";
            this._Label13.Size = new System.Drawing.Size(45, 13);
            this._Label13.TabIndex = 0;
            this._Label13.Text = "Label13";
            // 
            // tabSegment11
            // 
            this._tabSegment11.Controls.Add(this._GroupBox12);
            this._tabSegment11.Location = new System.Drawing.Point(4, 22);
            this._tabSegment11.Name = "tabSegment11";
            this._tabSegment11.Padding = new System.Windows.Forms.Padding(3);
            this._tabSegment11.Size = new System.Drawing.Size(537, 346);
            this._tabSegment11.TabIndex = 13;
            this._tabSegment11.Text = "*frmOption_AdminTool_tabSeg11";
            this._tabSegment11.UseVisualStyleBackColor = true;
            // 
            // GroupBox12
            // 
            this._GroupBox12.Controls.Add(this._Label14);
            this._GroupBox12.Location = new System.Drawing.Point(10, 265);
            this._GroupBox12.Name = "GroupBox12";
            this._GroupBox12.Size = new System.Drawing.Size(519, 67);
            this._GroupBox12.TabIndex = 1;
            this._GroupBox12.TabStop = false;
            // 
            // Label14
            // 
            this._Label14.AutoSize = true;
            this._Label14.Location = new System.Drawing.Point(237, 27);
            this._Label14.Name = "Label14";
            this._Label14.Size = new System.Drawing.Size(45, 13);
            this._Label14.TabIndex = 0;
            this._Label14.Text = "Label14";
            // 
            // tabSegment12
            // 
            this._tabSegment12.Controls.Add(this._GroupBox13);
            this._tabSegment12.Location = new System.Drawing.Point(4, 22);
            this._tabSegment12.Name = "tabSegment12";
            this._tabSegment12.Padding = new System.Windows.Forms.Padding(3);
            this._tabSegment12.Size = new System.Drawing.Size(537, 346);
            this._tabSegment12.TabIndex = 14;
            this._tabSegment12.Text = "*frmOption_AdminTool_tabSeg12";
            this._tabSegment12.UseVisualStyleBackColor = true;
            // 
            // GroupBox13
            // 
            this._GroupBox13.Controls.Add(this._Label15);
            this._GroupBox13.Location = new System.Drawing.Point(10, 265);
            this._GroupBox13.Name = "GroupBox13";
            this._GroupBox13.Size = new System.Drawing.Size(519, 67);
            this._GroupBox13.TabIndex = 1;
            this._GroupBox13.TabStop = false;
            // 
            // Label15
            // 
            this._Label15.AutoSize = true;
            this._Label15.Location = new System.Drawing.Point(237, 27);
            this._Label15.Name = "Label15";
            this._Label15.Size = new System.Drawing.Size(45, 13);
            this._Label15.TabIndex = 0;
            this._Label15.Text = "Label15";
            // 
            // tabSegment13
            // 
            this._tabSegment13.Controls.Add(this._GroupBox14);
            this._tabSegment13.Location = new System.Drawing.Point(4, 22);
            this._tabSegment13.Name = "tabSegment13";
            this._tabSegment13.Padding = new System.Windows.Forms.Padding(3);
            this._tabSegment13.Size = new System.Drawing.Size(537, 346);
            this._tabSegment13.TabIndex = 15;
            this._tabSegment13.Text = "*frmOption_AdminTool_tabSeg13";
            this._tabSegment13.UseVisualStyleBackColor = true;
            // 
            // GroupBox14
            // 
            this._GroupBox14.Controls.Add(this._Label16);
            this._GroupBox14.Location = new System.Drawing.Point(10, 265);
            this._GroupBox14.Name = "GroupBox14";
            this._GroupBox14.Size = new System.Drawing.Size(519, 67);
            this._GroupBox14.TabIndex = 1;
            this._GroupBox14.TabStop = false;
            // 
            // Label16
            // 
            this._Label16.AutoSize = true;
            this._Label16.Location = new System.Drawing.Point(237, 27);
            this._Label16.Name = "Label16";
            this._Label16.Size = new System.Drawing.Size(45, 13);
            this._Label16.TabIndex = 0;
            this._Label16.Text = "Label16";
            // 
            // btnHelp
            // 
            this._btnHelp.Location = new System.Drawing.Point(12, 12);
            this._btnHelp.Name = "btnHelp";
            this._btnHelp.Size = new System.Drawing.Size(50, 50);
            this._btnHelp.TabIndex = 1;
            this._btnHelp.UseVisualStyleBackColor = true;
            // 
            // btnProt
            // 
            this._btnProt.Location = new System.Drawing.Point(68, 12);
            this._btnProt.Name = "btnProt";
            this._btnProt.Size = new System.Drawing.Size(50, 50);
            this._btnProt.TabIndex = 2;
            this._btnProt.UseVisualStyleBackColor = true;
            // 
            // btnTrash
            // 
            this._btnTrash.Location = new System.Drawing.Point(124, 12);
            this._btnTrash.Name = "btnTrash";
            this._btnTrash.Size = new System.Drawing.Size(50, 50);
            this._btnTrash.TabIndex = 3;
            this._btnTrash.UseVisualStyleBackColor = true;
            // 
            // btnCancel
            // 
            this._btnCancel.Location = new System.Drawing.Point(503, 12);
            this._btnCancel.Name = "btnCancel";
            this._btnCancel.Size = new System.Drawing.Size(50, 50);
            this._btnCancel.TabIndex = 2;
            this._btnCancel.UseVisualStyleBackColor = true;
            // 
            // tabSegment14
            // 
            this._tabSegment14.Controls.Add(this._GroupBox15);
            this._tabSegment14.Location = new System.Drawing.Point(4, 22);
            this._tabSegment14.Name = "tabSegment14";
            this._tabSegment14.Padding = new System.Windows.Forms.Padding(3);
            this._tabSegment14.Size = new System.Drawing.Size(537, 346);
            this._tabSegment14.TabIndex = 16;
            this._tabSegment14.Text = "*frmOption_AdminTool_tabSeg14";
            this._tabSegment14.UseVisualStyleBackColor = true;
            // 
            // GroupBox15
            // 
            this._GroupBox15.Controls.Add(this._Label17);
            this._GroupBox15.Location = new System.Drawing.Point(10, 265);
            this._GroupBox15.Name = "GroupBox15";
            this._GroupBox15.Size = new System.Drawing.Size(519, 67);
            this._GroupBox15.TabIndex = 1;
            this._GroupBox15.TabStop = false;
            // 
            // Label17
            // 
            this._Label17.AutoSize = true;
            this._Label17.Location = new System.Drawing.Point(237, 27);
            this._Label17.Name = "Label17";
            this._Label17.Size = new System.Drawing.Size(45, 13);
            this._Label17.TabIndex = 0;
            this._Label17.Text = "Label17";
            // 
            // tabSegment15
            // 
            this._tabSegment15.Controls.Add(this._GroupBox16);
            this._tabSegment15.Location = new System.Drawing.Point(4, 22);
            this._tabSegment15.Name = "tabSegment15";
            this._tabSegment15.Padding = new System.Windows.Forms.Padding(3);
            this._tabSegment15.Size = new System.Drawing.Size(537, 346);
            this._tabSegment15.TabIndex = 17;
            this._tabSegment15.Text = "*frmOption_AdminTool_tabSeg15";
            this._tabSegment15.UseVisualStyleBackColor = true;
            // 
            // GroupBox16
            // 
            this._GroupBox16.Controls.Add(this._Label18);
            this._GroupBox16.Location = new System.Drawing.Point(10, 265);
            this._GroupBox16.Name = "GroupBox16";
            this._GroupBox16.Size = new System.Drawing.Size(519, 67);
            this._GroupBox16.TabIndex = 1;
            this._GroupBox16.TabStop = false;
            // 
            // Label18
            // 
            this._Label18.AutoSize = true;
            this._Label18.Location = new System.Drawing.Point(237, 27);
            this._Label18.Name = "Label18";
            this._Label18.Size = new System.Drawing.Size(45, 13);
            this._Label18.TabIndex = 0;
            this._Label18.Text = "Label18";
            // 
            // tabSegment16
            // 
            this._tabSegment16.Controls.Add(this._GroupBox17);
            this._tabSegment16.Location = new System.Drawing.Point(4, 22);
            this._tabSegment16.Name = "tabSegment16";
            this._tabSegment16.Padding = new System.Windows.Forms.Padding(3);
            this._tabSegment16.Size = new System.Drawing.Size(537, 346);
            this._tabSegment16.TabIndex = 18;
            this._tabSegment16.Text = "*frmOption_AdminTool_tabSeg16";
            this._tabSegment16.UseVisualStyleBackColor = true;
            // 
            // GroupBox17
            // 
            this._GroupBox17.Controls.Add(this._Label19);
            this._GroupBox17.Location = new System.Drawing.Point(10, 265);
            this._GroupBox17.Name = "GroupBox17";
            this._GroupBox17.Size = new System.Drawing.Size(519, 67);
            this._GroupBox17.TabIndex = 1;
            this._GroupBox17.TabStop = false;
            // 
            // Label19
            // 
            this._Label19.AutoSize = true;
            this._Label19.Location = new System.Drawing.Point(237, 27);
            this._Label19.Name = "Label19";
            this._Label19.Size = new System.Drawing.Size(45, 13);
            this._Label19.TabIndex = 0;
            this._Label19.Text = "Label19";
            // 
            // Label2
            // 
            this._Label2.AutoSize = true;
            this._Label2.Location = new System.Drawing.Point(237, 27);
            this._Label2.Name = "Label2";
            this._Label2.Size = new System.Drawing.Size(39, 13);
            this._Label2.TabIndex = 0;
            this._Label2.Text = "Label1";
            // 
            // ofdFile
            // 
            this._ofdFile.FileName = "OpenFileDialog1";
            // 
            // frmOption_AdminTool
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(565, 453);
            this.Controls.Add(this._btnCancel);
            this.Controls.Add(this._btnTrash);
            this.Controls.Add(this._btnProt);
            this.Controls.Add(this._btnHelp);
            this.Controls.Add(this._tabAdminTool);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.KeyPreview = true;
            this.Name = "frmOption_AdminTool";
            this.Text = "*frmOption_AdminTool";
            this._tabAdminTool.ResumeLayout(false);
            this._tabAllgemein.ResumeLayout(false);
            this._grpAllg.ResumeLayout(false);
            this._grpAllg.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)this._picCheck).EndInit();
            this._tabLOG.ResumeLayout(false);
            this._gr.ResumeLayout(false);
            this._gr.PerformLayout();
            this._tabMeldeSystem.ResumeLayout(false);
            this._GroupBox1.ResumeLayout(false);
            this._GroupBox1.PerformLayout();
            this._tabSegment1.ResumeLayout(false);
            this._GroupBox2.ResumeLayout(false);
            this._GroupBox2.PerformLayout();
            this._tabSegment2.ResumeLayout(false);
            this._GroupBox3.ResumeLayout(false);
            this._GroupBox3.PerformLayout();
            this._tabSegment3.ResumeLayout(false);
            this._GroupBox4.ResumeLayout(false);
            this._GroupBox4.PerformLayout();
            this._tabSegment4.ResumeLayout(false);
            this._GroupBox5.ResumeLayout(false);
            this._GroupBox5.PerformLayout();
            this._tabSegment5.ResumeLayout(false);
            this._GroupBox6.ResumeLayout(false);
            this._GroupBox6.PerformLayout();
            this._tabSegment6.ResumeLayout(false);
            this._GroupBox7.ResumeLayout(false);
            this._GroupBox7.PerformLayout();
            this._tabSegment7.ResumeLayout(false);
            this._GroupBox8.ResumeLayout(false);
            this._GroupBox8.PerformLayout();
            this._tabSegment8.ResumeLayout(false);
            this._GroupBox9.ResumeLayout(false);
            this._GroupBox9.PerformLayout();
            this._tabSegment9.ResumeLayout(false);
            this._GroupBox10.ResumeLayout(false);
            this._GroupBox10.PerformLayout();
            this._tabSegment10.ResumeLayout(false);
            this._GroupBox11.ResumeLayout(false);
            this._GroupBox11.PerformLayout();
            this._tabSegment11.ResumeLayout(false);
            this._GroupBox12.ResumeLayout(false);
            this._GroupBox12.PerformLayout();
            this._tabSegment12.ResumeLayout(false);
            this._GroupBox13.ResumeLayout(false);
            this._GroupBox13.PerformLayout();
            this._tabSegment13.ResumeLayout(false);
            this._GroupBox14.ResumeLayout(false);
            this._GroupBox14.PerformLayout();
            this._tabSegment14.ResumeLayout(false);
            this._GroupBox15.ResumeLayout(false);
            this._GroupBox15.PerformLayout();
            this._tabSegment15.ResumeLayout(false);
            this._GroupBox16.ResumeLayout(false);
            this._GroupBox16.PerformLayout();
            this._tabSegment16.ResumeLayout(false);
            this._GroupBox17.ResumeLayout(false);
            this._GroupBox17.PerformLayout();
            this.ResumeLayout(false);

        }
        internal System.Windows.Forms.TabControl _tabAdminTool;
        internal System.Windows.Forms.TabControl tabAdminTool
        {
            get { return _tabAdminTool; }
            set { _tabAdminTool = value; }
        }
        internal System.Windows.Forms.TabPage _tabAllgemein;
        internal System.Windows.Forms.TabPage tabAllgemein
        {
            get { return _tabAllgemein; }
            set { _tabAllgemein = value; }
        }
        internal System.Windows.Forms.TabPage _tabLOG;
        internal System.Windows.Forms.TabPage tabLOG
        {
            get { return _tabLOG; }
            set { _tabLOG = value; }
        }
        internal System.Windows.Forms.TabPage _tabMeldeSystem;
        internal System.Windows.Forms.TabPage tabMeldeSystem
        {
            get { return _tabMeldeSystem; }
            set { _tabMeldeSystem = value; }
        }
        internal System.Windows.Forms.TabPage _tabSegment1;
        internal System.Windows.Forms.TabPage tabSegment1
        {
            get { return _tabSegment1; }
            set { _tabSegment1 = value; }
        }
        internal System.Windows.Forms.TabPage _tabSegment2;
        internal System.Windows.Forms.TabPage tabSegment2
        {
            get { return _tabSegment2; }
            set { _tabSegment2 = value; }
        }
        internal System.Windows.Forms.TabPage _tabSegment3;
        internal System.Windows.Forms.TabPage tabSegment3
        {
            get { return _tabSegment3; }
            set { _tabSegment3 = value; }
        }
        internal System.Windows.Forms.TabPage _tabSegment4;
        internal System.Windows.Forms.TabPage tabSegment4
        {
            get { return _tabSegment4; }
            set { _tabSegment4 = value; }
        }
        internal System.Windows.Forms.TabPage _tabSegment5;
        internal System.Windows.Forms.TabPage tabSegment5
        {
            get { return _tabSegment5; }
            set { _tabSegment5 = value; }
        }
        internal System.Windows.Forms.TabPage _tabSegment6;
        internal System.Windows.Forms.TabPage tabSegment6
        {
            get { return _tabSegment6; }
            set { _tabSegment6 = value; }
        }
        internal System.Windows.Forms.TabPage _tabSegment7;
        internal System.Windows.Forms.TabPage tabSegment7
        {
            get { return _tabSegment7; }
            set { _tabSegment7 = value; }
        }
        internal System.Windows.Forms.TabPage _tabSegment8;
        internal System.Windows.Forms.TabPage tabSegment8
        {
            get { return _tabSegment8; }
            set { _tabSegment8 = value; }
        }
        internal System.Windows.Forms.TabPage _tabSegment9;
        internal System.Windows.Forms.TabPage tabSegment9
        {
            get { return _tabSegment9; }
            set { _tabSegment9 = value; }
        }
        internal System.Windows.Forms.TabPage _tabSegment10;
        internal System.Windows.Forms.TabPage tabSegment10
        {
            get { return _tabSegment10; }
            set { _tabSegment10 = value; }
        }
        internal System.Windows.Forms.TabPage _tabSegment11;
        internal System.Windows.Forms.TabPage tabSegment11
        {
            get { return _tabSegment11; }
            set { _tabSegment11 = value; }
        }
        internal System.Windows.Forms.TabPage _tabSegment12;
        internal System.Windows.Forms.TabPage tabSegment12
        {
            get { return _tabSegment12; }
            set { _tabSegment12 = value; }
        }
        internal System.Windows.Forms.TabPage _tabSegment13;
        internal System.Windows.Forms.TabPage tabSegment13
        {
            get { return _tabSegment13; }
            set { _tabSegment13 = value; }
        }
        internal System.Windows.Forms.Button _btnHelp;
        internal System.Windows.Forms.Button btnHelp
        {
            get { return _btnHelp; }
            set { _btnHelp = value; }
        }
        internal System.Windows.Forms.Button _btnProt;
        internal System.Windows.Forms.Button btnProt
        {
            get { return _btnProt; }
            set { _btnProt = value; }
        }
        internal System.Windows.Forms.Button _btnTrash;
        internal System.Windows.Forms.Button btnTrash
        {
            get { return _btnTrash; }
            set { _btnTrash = value; }
        }
        internal System.Windows.Forms.Button _btnCancel;
        internal System.Windows.Forms.Button btnCancel
        {
            get { return _btnCancel; }
            set
            {
                if (_btnCancel != null)
                {
                    _btnCancel.Click -= btnCancel_Click;
                }
                _btnCancel = value;
                if (_btnCancel != null)
                {
                    _btnCancel.Click += btnCancel_Click;
                }
            }
        }
        internal System.Windows.Forms.TabPage _tabSegment14;
        internal System.Windows.Forms.TabPage tabSegment14
        {
            get { return _tabSegment14; }
            set { _tabSegment14 = value; }
        }
        internal System.Windows.Forms.TabPage _tabSegment15;
        internal System.Windows.Forms.TabPage tabSegment15
        {
            get { return _tabSegment15; }
            set { _tabSegment15 = value; }
        }
        internal System.Windows.Forms.TabPage _tabSegment16;
        internal System.Windows.Forms.TabPage tabSegment16
        {
            get { return _tabSegment16; }
            set { _tabSegment16 = value; }
        }
        internal System.Windows.Forms.GroupBox _grpAllg;
        internal System.Windows.Forms.GroupBox grpAllg
        {
            get { return _grpAllg; }
            set { _grpAllg = value; }
        }
        internal System.Windows.Forms.TextBox _txtPass;
        internal System.Windows.Forms.TextBox txtPass
        {
            get { return _txtPass; }
            set { _txtPass = value; }
        }
        internal System.Windows.Forms.Label _lblPass;
        internal System.Windows.Forms.Label lblPass
        {
            get { return _lblPass; }
            set { _lblPass = value; }
        }
        internal System.Windows.Forms.ComboBox _cmbTime;
        internal System.Windows.Forms.ComboBox cmbTime
        {
            get { return _cmbTime; }
            set { _cmbTime = value; }
        }
        internal System.Windows.Forms.RadioButton _rdbDaily;
        internal System.Windows.Forms.RadioButton rdbDaily
        {
            get { return _rdbDaily; }
            set { _rdbDaily = value; }
        }
        internal System.Windows.Forms.RadioButton _rdbMan;
        internal System.Windows.Forms.RadioButton rdbMan
        {
            get { return _rdbMan; }
            set { _rdbMan = value; }
        }
        internal System.Windows.Forms.Label _lblCheck;
        internal System.Windows.Forms.Label lblCheck
        {
            get { return _lblCheck; }
            set { _lblCheck = value; }
        }
        internal System.Windows.Forms.CheckBox _chkSkipPrompt;
        internal System.Windows.Forms.CheckBox chkSkipPrompt
        {
            get { return _chkSkipPrompt; }
            set { _chkSkipPrompt = value; }
        }
        internal System.Windows.Forms.Button _btnSelect;
        internal System.Windows.Forms.Button btnSelect
        {
            get { return _btnSelect; }
            set
            {
                if (_btnSelect != null)
                {
                    _btnSelect.Click -= btnSelect_Click;
                }
                _btnSelect = value;
                if (_btnSelect != null)
                {
                    _btnSelect.Click += btnSelect_Click;
                }
            }
        }
        internal System.Windows.Forms.TextBox _txtAdminProt;
        internal System.Windows.Forms.TextBox txtAdminProt
        {
            get { return _txtAdminProt; }
            set { _txtAdminProt = value; }
        }
        internal System.Windows.Forms.Label _lblAdminProt;
        internal System.Windows.Forms.Label lblAdminProt
        {
            get { return _lblAdminProt; }
            set { _lblAdminProt = value; }
        }
        internal System.Windows.Forms.PictureBox _picCheck;
        internal System.Windows.Forms.PictureBox picCheck
        {
            get { return _picCheck; }
            set { _picCheck = value; }
        }
        internal System.Windows.Forms.GroupBox _gr;
        internal System.Windows.Forms.GroupBox gr
        {
            get { return _gr; }
            set { _gr = value; }
        }
        internal System.Windows.Forms.Label _Label1;
        internal System.Windows.Forms.Label Label1
        {
            get { return _Label1; }
            set { _Label1 = value; }
        }
        internal System.Windows.Forms.GroupBox _GroupBox1;
        internal System.Windows.Forms.GroupBox GroupBox1
        {
            get { return _GroupBox1; }
            set { _GroupBox1 = value; }
        }
        internal System.Windows.Forms.Label _Label3;
        internal System.Windows.Forms.Label Label3
        {
            get { return _Label3; }
            set { _Label3 = value; }
        }
        internal System.Windows.Forms.GroupBox _GroupBox2;
        internal System.Windows.Forms.GroupBox GroupBox2
        {
            get { return _GroupBox2; }
            set { _GroupBox2 = value; }
        }
        internal System.Windows.Forms.Label _Label4;
        internal System.Windows.Forms.Label Label4
        {
            get { return _Label4; }
            set { _Label4 = value; }
        }
        internal System.Windows.Forms.GroupBox _GroupBox3;
        internal System.Windows.Forms.GroupBox GroupBox3
        {
            get { return _GroupBox3; }
            set { _GroupBox3 = value; }
        }
        internal System.Windows.Forms.Label _Label5;
        internal System.Windows.Forms.Label Label5
        {
            get { return _Label5; }
            set { _Label5 = value; }
        }
        internal System.Windows.Forms.GroupBox _GroupBox4;
        internal System.Windows.Forms.GroupBox GroupBox4
        {
            get { return _GroupBox4; }
            set { _GroupBox4 = value; }
        }
        internal System.Windows.Forms.Label _Label6;
        internal System.Windows.Forms.Label Label6
        {
            get { return _Label6; }
            set { _Label6 = value; }
        }
        internal System.Windows.Forms.GroupBox _GroupBox5;
        internal System.Windows.Forms.GroupBox GroupBox5
        {
            get { return _GroupBox5; }
            set { _GroupBox5 = value; }
        }
        internal System.Windows.Forms.Label _Label7;
        internal System.Windows.Forms.Label Label7
        {
            get { return _Label7; }
            set { _Label7 = value; }
        }
        internal System.Windows.Forms.GroupBox _GroupBox6;
        internal System.Windows.Forms.GroupBox GroupBox6
        {
            get { return _GroupBox6; }
            set { _GroupBox6 = value; }
        }
        internal System.Windows.Forms.Label _Label8;
        internal System.Windows.Forms.Label Label8
        {
            get { return _Label8; }
            set { _Label8 = value; }
        }
        internal System.Windows.Forms.GroupBox _GroupBox7;
        internal System.Windows.Forms.GroupBox GroupBox7
        {
            get { return _GroupBox7; }
            set { _GroupBox7 = value; }
        }
        internal System.Windows.Forms.Label _Label9;
        internal System.Windows.Forms.Label Label9
        {
            get { return _Label9; }
            set { _Label9 = value; }
        }
        internal System.Windows.Forms.GroupBox _GroupBox8;
        internal System.Windows.Forms.GroupBox GroupBox8
        {
            get { return _GroupBox8; }
            set { _GroupBox8 = value; }
        }
        internal System.Windows.Forms.Label _Label10;
        internal System.Windows.Forms.Label Label10
        {
            get { return _Label10; }
            set { _Label10 = value; }
        }
        internal System.Windows.Forms.GroupBox _GroupBox9;
        internal System.Windows.Forms.GroupBox GroupBox9
        {
            get { return _GroupBox9; }
            set { _GroupBox9 = value; }
        }
        internal System.Windows.Forms.Label _Label11;
        internal System.Windows.Forms.Label Label11
        {
            get { return _Label11; }
            set { _Label11 = value; }
        }
        internal System.Windows.Forms.GroupBox _GroupBox10;
        internal System.Windows.Forms.GroupBox GroupBox10
        {
            get { return _GroupBox10; }
            set { _GroupBox10 = value; }
        }
        internal System.Windows.Forms.Label _Label12;
        internal System.Windows.Forms.Label Label12
        {
            get { return _Label12; }
            set { _Label12 = value; }
        }
        internal System.Windows.Forms.GroupBox _GroupBox11;
        internal System.Windows.Forms.GroupBox GroupBox11
        {
            get { return _GroupBox11; }
            set { _GroupBox11 = value; }
        }
        internal System.Windows.Forms.Label _Label13;
        internal System.Windows.Forms.Label Label13
        {
            get { return _Label13; }
            set { _Label13 = value; }
        }
        internal System.Windows.Forms.GroupBox _GroupBox12;
        internal System.Windows.Forms.GroupBox GroupBox12
        {
            get { return _GroupBox12; }
            set { _GroupBox12 = value; }
        }
        internal System.Windows.Forms.Label _Label14;
        internal System.Windows.Forms.Label Label14
        {
            get { return _Label14; }
            set { _Label14 = value; }
        }
        internal System.Windows.Forms.GroupBox _GroupBox13;
        internal System.Windows.Forms.GroupBox GroupBox13
        {
            get { return _GroupBox13; }
            set { _GroupBox13 = value; }
        }
        internal System.Windows.Forms.Label _Label15;
        internal System.Windows.Forms.Label Label15
        {
            get { return _Label15; }
            set { _Label15 = value; }
        }
        internal System.Windows.Forms.GroupBox _GroupBox14;
        internal System.Windows.Forms.GroupBox GroupBox14
        {
            get { return _GroupBox14; }
            set { _GroupBox14 = value; }
        }
        internal System.Windows.Forms.Label _Label16;
        internal System.Windows.Forms.Label Label16
        {
            get { return _Label16; }
            set { _Label16 = value; }
        }
        internal System.Windows.Forms.GroupBox _GroupBox15;
        internal System.Windows.Forms.GroupBox GroupBox15
        {
            get { return _GroupBox15; }
            set { _GroupBox15 = value; }
        }
        internal System.Windows.Forms.Label _Label17;
        internal System.Windows.Forms.Label Label17
        {
            get { return _Label17; }
            set { _Label17 = value; }
        }
        internal System.Windows.Forms.GroupBox _GroupBox16;
        internal System.Windows.Forms.GroupBox GroupBox16
        {
            get { return _GroupBox16; }
            set { _GroupBox16 = value; }
        }
        internal System.Windows.Forms.Label _Label18;
        internal System.Windows.Forms.Label Label18
        {
            get { return _Label18; }
            set { _Label18 = value; }
        }
        internal System.Windows.Forms.GroupBox _GroupBox17;
        internal System.Windows.Forms.GroupBox GroupBox17
        {
            get { return _GroupBox17; }
            set { _GroupBox17 = value; }
        }
        internal System.Windows.Forms.Label _Label19;
        internal System.Windows.Forms.Label Label19
        {
            get { return _Label19; }
            set { _Label19 = value; }
        }
        internal System.Windows.Forms.Label _Label2;
        internal System.Windows.Forms.Label Label2
        {
            get { return _Label2; }
            set { _Label2 = value; }
        }
        internal System.Windows.Forms.OpenFileDialog _ofdFile;
        internal System.Windows.Forms.OpenFileDialog ofdFile
        {
            get { return _ofdFile; }
            set { _ofdFile = value; }
        }

        private void frmOption_AdminTool_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
        {
            GlobalFile.SaveFormState(this, "");
        }

        private void frmOption_AdminTool_Load(object sender, System.EventArgs e)
        {
            this.Text = GlobalFile.Language.GetString(this.Text);

            foreach (Control childctrl in Controls)
            {
                childctrl.Text = GlobalFile.Language.GetString(childctrl.Text);
                foreach (Control childctrl2 in childctrl.Controls)
                {
                    childctrl2.Text = GlobalFile.Language.GetString(childctrl2.Text);
                    foreach (Control childctrl3 in childctrl2.Controls)
                    {
                        childctrl3.Text = GlobalFile.Language.GetString(childctrl3.Text);
                        foreach (Control childctrl4 in childctrl3.Controls)
                            childctrl4.Text = GlobalFile.Language.GetString(childctrl4.Text);
                    }
                }
            }

            GlobalFile.LoadFormState(this, "");
        }

        private void btnCancel_Click(object sender, System.EventArgs e)
        {
            this.Close();
        }

        private void btnSelect_Click(object sender, System.EventArgs e)
        {
            if (ofdFile.ShowDialog() == DialogResult.OK)
            {
                this.txtAdminProt.Text = ofdFile.FileName;
            }
        }
    }
}
