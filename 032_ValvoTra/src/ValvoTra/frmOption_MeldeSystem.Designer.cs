using System.ComponentModel;
using Microsoft.VisualBasic.CompilerServices;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;

namespace ValvoTra
{
	public partial class frmOption_MeldeSystem : System.Windows.Forms.Form
	{
		[DebuggerStepThrough()]
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmOption_MeldeSystem));
			this.btnOK = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			this.fbdMeldeOrdner = new System.Windows.Forms.FolderBrowserDialog();
			this.ColorDialog = new System.Windows.Forms.ColorDialog();
			this.fbdArchivOrdner = new System.Windows.Forms.FolderBrowserDialog();
			this.Panel1 = new System.Windows.Forms.Panel();
			this.grpMeld = new System.Windows.Forms.GroupBox();
			this.lblArchivOrdner = new System.Windows.Forms.Label();
			this.txtArchivOrdner = new System.Windows.Forms.TextBox();
			this.btnArchiv = new System.Windows.Forms.Button();
			this.lblBildMeldung = new System.Windows.Forms.Label();
			this.lblAkMeldung = new System.Windows.Forms.Label();
			this.chkBildMeldung = new System.Windows.Forms.CheckBox();
			this.chkAkMeldung = new System.Windows.Forms.CheckBox();
			this.txtBildMeldung = new System.Windows.Forms.TextBox();
			this.txtAkMeldung = new System.Windows.Forms.TextBox();
			this.tabAreas = new System.Windows.Forms.TabControl();
			this.tabPage1To4 = new System.Windows.Forms.TabPage();
			this.btnHg4 = new System.Windows.Forms.Button();
			this.btnHg3 = new System.Windows.Forms.Button();
			this.btnHg2 = new System.Windows.Forms.Button();
			this.btnHg1 = new System.Windows.Forms.Button();
			this.Label24 = new System.Windows.Forms.Label();
			this.Label25 = new System.Windows.Forms.Label();
			this.Label26 = new System.Windows.Forms.Label();
			this.Label27 = new System.Windows.Forms.Label();
			this.btnVg4 = new System.Windows.Forms.Button();
			this.btnVg3 = new System.Windows.Forms.Button();
			this.btnVg2 = new System.Windows.Forms.Button();
			this.btnVg1 = new System.Windows.Forms.Button();
			this.Label20 = new System.Windows.Forms.Label();
			this.Label21 = new System.Windows.Forms.Label();
			this.Label22 = new System.Windows.Forms.Label();
			this.Label23 = new System.Windows.Forms.Label();
			this.txtBis4 = new System.Windows.Forms.TextBox();
			this.txtBis3 = new System.Windows.Forms.TextBox();
			this.txtBis2 = new System.Windows.Forms.TextBox();
			this.txtBis1 = new System.Windows.Forms.TextBox();
			this.Label16 = new System.Windows.Forms.Label();
			this.Label17 = new System.Windows.Forms.Label();
			this.Label18 = new System.Windows.Forms.Label();
			this.Label19 = new System.Windows.Forms.Label();
			this.txtVon4 = new System.Windows.Forms.TextBox();
			this.txtVon3 = new System.Windows.Forms.TextBox();
			this.txtVon2 = new System.Windows.Forms.TextBox();
			this.txtVon1 = new System.Windows.Forms.TextBox();
			this.Label12 = new System.Windows.Forms.Label();
			this.Label13 = new System.Windows.Forms.Label();
			this.Label14 = new System.Windows.Forms.Label();
			this.Label15 = new System.Windows.Forms.Label();
			this.txtBez4 = new System.Windows.Forms.TextBox();
			this.txtBez3 = new System.Windows.Forms.TextBox();
			this.txtBez2 = new System.Windows.Forms.TextBox();
			this.txtBez1 = new System.Windows.Forms.TextBox();
			this.Label4 = new System.Windows.Forms.Label();
			this.Label3 = new System.Windows.Forms.Label();
			this.Label2 = new System.Windows.Forms.Label();
			this.Label1 = new System.Windows.Forms.Label();
			this.tabPage5To8 = new System.Windows.Forms.TabPage();
			this.btnHg8 = new System.Windows.Forms.Button();
			this.btnHg7 = new System.Windows.Forms.Button();
			this.btnHg6 = new System.Windows.Forms.Button();
			this.btnHg5 = new System.Windows.Forms.Button();
			this.Label5 = new System.Windows.Forms.Label();
			this.Label6 = new System.Windows.Forms.Label();
			this.Label7 = new System.Windows.Forms.Label();
			this.Label10 = new System.Windows.Forms.Label();
			this.btnVg8 = new System.Windows.Forms.Button();
			this.btnVg7 = new System.Windows.Forms.Button();
			this.btnVg6 = new System.Windows.Forms.Button();
			this.btnVg5 = new System.Windows.Forms.Button();
			this.Label11 = new System.Windows.Forms.Label();
			this.Label28 = new System.Windows.Forms.Label();
			this.Label29 = new System.Windows.Forms.Label();
			this.Label30 = new System.Windows.Forms.Label();
			this.txtBis8 = new System.Windows.Forms.TextBox();
			this.txtBis7 = new System.Windows.Forms.TextBox();
			this.txtBis6 = new System.Windows.Forms.TextBox();
			this.txtBis5 = new System.Windows.Forms.TextBox();
			this.Label31 = new System.Windows.Forms.Label();
			this.Label32 = new System.Windows.Forms.Label();
			this.Label33 = new System.Windows.Forms.Label();
			this.Label34 = new System.Windows.Forms.Label();
			this.txtVon8 = new System.Windows.Forms.TextBox();
			this.txtVon7 = new System.Windows.Forms.TextBox();
			this.txtVon6 = new System.Windows.Forms.TextBox();
			this.txtVon5 = new System.Windows.Forms.TextBox();
			this.Label35 = new System.Windows.Forms.Label();
			this.Label36 = new System.Windows.Forms.Label();
			this.Label37 = new System.Windows.Forms.Label();
			this.Label38 = new System.Windows.Forms.Label();
			this.txtBez8 = new System.Windows.Forms.TextBox();
			this.txtBez7 = new System.Windows.Forms.TextBox();
			this.txtBez6 = new System.Windows.Forms.TextBox();
			this.txtBez5 = new System.Windows.Forms.TextBox();
			this.Label39 = new System.Windows.Forms.Label();
			this.Label40 = new System.Windows.Forms.Label();
			this.Label41 = new System.Windows.Forms.Label();
			this.Label42 = new System.Windows.Forms.Label();
			this.tabPage9To12 = new System.Windows.Forms.TabPage();
			this.btnHg12 = new System.Windows.Forms.Button();
			this.btnHg11 = new System.Windows.Forms.Button();
			this.btnHg10 = new System.Windows.Forms.Button();
			this.btnHg9 = new System.Windows.Forms.Button();
			this.Label43 = new System.Windows.Forms.Label();
			this.Label44 = new System.Windows.Forms.Label();
			this.Label45 = new System.Windows.Forms.Label();
			this.Label46 = new System.Windows.Forms.Label();
			this.btnVg12 = new System.Windows.Forms.Button();
			this.btnVg11 = new System.Windows.Forms.Button();
			this.btnVg10 = new System.Windows.Forms.Button();
			this.btnVg9 = new System.Windows.Forms.Button();
			this.Label47 = new System.Windows.Forms.Label();
			this.Label48 = new System.Windows.Forms.Label();
			this.Label49 = new System.Windows.Forms.Label();
			this.Label50 = new System.Windows.Forms.Label();
			this.txtBis12 = new System.Windows.Forms.TextBox();
			this.txtBis11 = new System.Windows.Forms.TextBox();
			this.txtBis10 = new System.Windows.Forms.TextBox();
			this.txtBis9 = new System.Windows.Forms.TextBox();
			this.Label51 = new System.Windows.Forms.Label();
			this.Label52 = new System.Windows.Forms.Label();
			this.Label53 = new System.Windows.Forms.Label();
			this.Label54 = new System.Windows.Forms.Label();
			this.txtVon12 = new System.Windows.Forms.TextBox();
			this.txtVon11 = new System.Windows.Forms.TextBox();
			this.txtVon10 = new System.Windows.Forms.TextBox();
			this.txtVon9 = new System.Windows.Forms.TextBox();
			this.Label55 = new System.Windows.Forms.Label();
			this.Label56 = new System.Windows.Forms.Label();
			this.Label57 = new System.Windows.Forms.Label();
			this.Label58 = new System.Windows.Forms.Label();
			this.txtBez12 = new System.Windows.Forms.TextBox();
			this.txtBez11 = new System.Windows.Forms.TextBox();
			this.txtBez10 = new System.Windows.Forms.TextBox();
			this.txtBez9 = new System.Windows.Forms.TextBox();
			this.Label59 = new System.Windows.Forms.Label();
			this.Label60 = new System.Windows.Forms.Label();
			this.Label61 = new System.Windows.Forms.Label();
			this.Label62 = new System.Windows.Forms.Label();
			this.tabPage13To16 = new System.Windows.Forms.TabPage();
			this.btnHg16 = new System.Windows.Forms.Button();
			this.btnHg15 = new System.Windows.Forms.Button();
			this.btnHg14 = new System.Windows.Forms.Button();
			this.btnHg13 = new System.Windows.Forms.Button();
			this.Label63 = new System.Windows.Forms.Label();
			this.Label64 = new System.Windows.Forms.Label();
			this.Label65 = new System.Windows.Forms.Label();
			this.Label66 = new System.Windows.Forms.Label();
			this.btnVg16 = new System.Windows.Forms.Button();
			this.btnVg15 = new System.Windows.Forms.Button();
			this.btnVg14 = new System.Windows.Forms.Button();
			this.btnVg13 = new System.Windows.Forms.Button();
			this.Label67 = new System.Windows.Forms.Label();
			this.Label68 = new System.Windows.Forms.Label();
			this.Label69 = new System.Windows.Forms.Label();
			this.Label70 = new System.Windows.Forms.Label();
			this.txtBis16 = new System.Windows.Forms.TextBox();
			this.txtBis15 = new System.Windows.Forms.TextBox();
			this.txtBis14 = new System.Windows.Forms.TextBox();
			this.txtBis13 = new System.Windows.Forms.TextBox();
			this.Label71 = new System.Windows.Forms.Label();
			this.Label72 = new System.Windows.Forms.Label();
			this.Label73 = new System.Windows.Forms.Label();
			this.Label74 = new System.Windows.Forms.Label();
			this.txtVon16 = new System.Windows.Forms.TextBox();
			this.txtVon15 = new System.Windows.Forms.TextBox();
			this.txtVon14 = new System.Windows.Forms.TextBox();
			this.txtVon13 = new System.Windows.Forms.TextBox();
			this.Label75 = new System.Windows.Forms.Label();
			this.Label76 = new System.Windows.Forms.Label();
			this.Label77 = new System.Windows.Forms.Label();
			this.Label78 = new System.Windows.Forms.Label();
			this.txtBez16 = new System.Windows.Forms.TextBox();
			this.txtBez15 = new System.Windows.Forms.TextBox();
			this.txtBez14 = new System.Windows.Forms.TextBox();
			this.txtBez13 = new System.Windows.Forms.TextBox();
			this.Label79 = new System.Windows.Forms.Label();
			this.Label80 = new System.Windows.Forms.Label();
			this.Label81 = new System.Windows.Forms.Label();
			this.Label82 = new System.Windows.Forms.Label();
			this.lblAreasCollide = new System.Windows.Forms.Label();
			this.grpAdr = new System.Windows.Forms.GroupBox();
			this.lblMeldeBits = new System.Windows.Forms.Label();
			this.lblQuitBits = new System.Windows.Forms.Label();
			this.lblRückAddr = new System.Windows.Forms.Label();
			this.lblSammelMeldung = new System.Windows.Forms.Label();
			this.lblSammelAddr = new System.Windows.Forms.Label();
			this.chkMeldeBits = new System.Windows.Forms.CheckBox();
			this.chkQuittBits = new System.Windows.Forms.CheckBox();
			this.chkRückAdr = new System.Windows.Forms.CheckBox();
			this.chkSammelAdr = new System.Windows.Forms.CheckBox();
			this.txtMeldeBits = new System.Windows.Forms.TextBox();
			this.txtQuittBits = new System.Windows.Forms.TextBox();
			this.txtRückAdr = new System.Windows.Forms.TextBox();
			this.txtSammelVon = new System.Windows.Forms.TextBox();
			this.Label8 = new System.Windows.Forms.Label();
			this.txtSammelBis = new System.Windows.Forms.TextBox();
			this.Label9 = new System.Windows.Forms.Label();
			this.lblAnzahl = new System.Windows.Forms.Label();
			this.chkFernSammel = new System.Windows.Forms.CheckBox();
			this.txtSammelAdr = new System.Windows.Forms.TextBox();
			this.txtFernSammel = new System.Windows.Forms.TextBox();
			this.grpProtokollierung = new System.Windows.Forms.GroupBox();
			this.txtMeldeOrdner = new System.Windows.Forms.TextBox();
			this.btnMeldeOrdner = new System.Windows.Forms.Button();
			this.lblMeldeOrdner = new System.Windows.Forms.Label();
			this.cmbDatabase = new System.Windows.Forms.ComboBox();
			this.chkDatabase = new System.Windows.Forms.CheckBox();
			this.lblSprache = new System.Windows.Forms.Label();
			this.cmbSprache = new System.Windows.Forms.ComboBox();
			this.chkMGD = new System.Windows.Forms.CheckBox();
			this.chkASCII = new System.Windows.Forms.CheckBox();
			this.chkPrinter = new System.Windows.Forms.CheckBox();
			this.btnMeldeTexte = new System.Windows.Forms.Button();
			this.Panel1.SuspendLayout();
			this.grpMeld.SuspendLayout();
			this.tabAreas.SuspendLayout();
			this.tabPage1To4.SuspendLayout();
			this.tabPage5To8.SuspendLayout();
			this.tabPage9To12.SuspendLayout();
			this.tabPage13To16.SuspendLayout();
			this.grpAdr.SuspendLayout();
			this.grpProtokollierung.SuspendLayout();
			this.SuspendLayout();
			//
			//btnOK
			//
			this.btnOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.btnOK.Image = (System.Drawing.Image)ValvoTra.My.Resources.Resources.btnOK_24;
			this.btnOK.Location = new System.Drawing.Point(577, 598);
			this.btnOK.Name = "btnOK";
			this.btnOK.Size = new System.Drawing.Size(108, 29);
			this.btnOK.TabIndex = 79;
			this.btnOK.Text = "*btnOK";
			this.btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
			this.btnOK.UseVisualStyleBackColor = true;
			//
			//btnCancel
			//
			this.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.btnCancel.Image = (System.Drawing.Image)ValvoTra.My.Resources.Resources.btnCancel_24;
			this.btnCancel.Location = new System.Drawing.Point(691, 598);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new System.Drawing.Size(108, 29);
			this.btnCancel.TabIndex = 80;
			this.btnCancel.Text = "*btnCancel";
			this.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
			this.btnCancel.UseVisualStyleBackColor = true;
			//
			//Panel1
			//
			this.Panel1.Anchor = (System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right);
			this.Panel1.AutoScroll = true;
			this.Panel1.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
			this.Panel1.Controls.Add(this.grpMeld);
			this.Panel1.Controls.Add(this.tabAreas);
			this.Panel1.Controls.Add(this.lblAreasCollide);
			this.Panel1.Controls.Add(this.grpAdr);
			this.Panel1.Controls.Add(this.grpProtokollierung);
			this.Panel1.Location = new System.Drawing.Point(1, 1);
			this.Panel1.Name = "Panel1";
			this.Panel1.Size = new System.Drawing.Size(807, 591);
			this.Panel1.TabIndex = 90;
			//
			//grpMeld
			//
			this.grpMeld.Controls.Add(this.lblArchivOrdner);
			this.grpMeld.Controls.Add(this.txtArchivOrdner);
			this.grpMeld.Controls.Add(this.btnArchiv);
			this.grpMeld.Controls.Add(this.lblBildMeldung);
			this.grpMeld.Controls.Add(this.lblAkMeldung);
			this.grpMeld.Controls.Add(this.chkBildMeldung);
			this.grpMeld.Controls.Add(this.chkAkMeldung);
			this.grpMeld.Controls.Add(this.txtBildMeldung);
			this.grpMeld.Controls.Add(this.txtAkMeldung);
			this.grpMeld.Location = new System.Drawing.Point(16, 493);
			this.grpMeld.Name = "grpMeld";
			this.grpMeld.Size = new System.Drawing.Size(783, 92);
			this.grpMeld.TabIndex = 92;
			this.grpMeld.TabStop = false;
			//
			//lblArchivOrdner
			//
			this.lblArchivOrdner.AutoSize = true;
			this.lblArchivOrdner.Location = new System.Drawing.Point(6, 65);
			this.lblArchivOrdner.Name = "lblArchivOrdner";
			this.lblArchivOrdner.Size = new System.Drawing.Size(203, 13);
			this.lblArchivOrdner.TabIndex = 84;
			this.lblArchivOrdner.Text = "*frmOption_MeldeSystem_lblArchivOrdner";
			//
			//txtArchivOrdner
			//
			this.txtArchivOrdner.Anchor = (System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right);
			this.txtArchivOrdner.Location = new System.Drawing.Point(91, 62);
			this.txtArchivOrdner.MaxLength = 60;
			this.txtArchivOrdner.Name = "txtArchivOrdner";
			this.txtArchivOrdner.Size = new System.Drawing.Size(645, 20);
			this.txtArchivOrdner.TabIndex = 77;
			//
			//btnArchiv
			//
			this.btnArchiv.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right);
			this.btnArchiv.Location = new System.Drawing.Point(742, 62);
			this.btnArchiv.Name = "btnArchiv";
			this.btnArchiv.Size = new System.Drawing.Size(30, 20);
			this.btnArchiv.TabIndex = 83;
			this.btnArchiv.Text = "...";
			this.btnArchiv.UseVisualStyleBackColor = true;
			//
			//lblBildMeldung
			//
			this.lblBildMeldung.AutoSize = true;
			this.lblBildMeldung.Location = new System.Drawing.Point(6, 16);
			this.lblBildMeldung.Name = "lblBildMeldung";
			this.lblBildMeldung.Size = new System.Drawing.Size(181, 13);
			this.lblBildMeldung.TabIndex = 70;
			this.lblBildMeldung.Text = "*frmOption_MeldeSystem_lblBildMeld";
			//
			//lblAkMeldung
			//
			this.lblAkMeldung.AutoSize = true;
			this.lblAkMeldung.Location = new System.Drawing.Point(6, 39);
			this.lblAkMeldung.Name = "lblAkMeldung";
			this.lblAkMeldung.Size = new System.Drawing.Size(177, 13);
			this.lblAkMeldung.TabIndex = 71;
			this.lblAkMeldung.Text = "*frmOption_MeldeSystem_lblAkMeld";
			//
			//chkBildMeldung
			//
			this.chkBildMeldung.AutoSize = true;
			this.chkBildMeldung.Location = new System.Drawing.Point(178, 16);
			this.chkBildMeldung.Name = "chkBildMeldung";
			this.chkBildMeldung.Size = new System.Drawing.Size(15, 14);
			this.chkBildMeldung.TabIndex = 73;
			this.chkBildMeldung.UseVisualStyleBackColor = true;
			//
			//chkAkMeldung
			//
			this.chkAkMeldung.AutoSize = true;
			this.chkAkMeldung.Location = new System.Drawing.Point(178, 39);
			this.chkAkMeldung.Name = "chkAkMeldung";
			this.chkAkMeldung.Size = new System.Drawing.Size(15, 14);
			this.chkAkMeldung.TabIndex = 74;
			this.chkAkMeldung.UseVisualStyleBackColor = true;
			//
			//txtBildMeldung
			//
			this.txtBildMeldung.Cursor = System.Windows.Forms.Cursors.Default;
			this.txtBildMeldung.Location = new System.Drawing.Point(198, 10);
			this.txtBildMeldung.Name = "txtBildMeldung";
			this.txtBildMeldung.Size = new System.Drawing.Size(126, 20);
			this.txtBildMeldung.TabIndex = 75;
			this.txtBildMeldung.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			//
			//txtAkMeldung
			//
			this.txtAkMeldung.Cursor = System.Windows.Forms.Cursors.Default;
			this.txtAkMeldung.Location = new System.Drawing.Point(198, 36);
			this.txtAkMeldung.Name = "txtAkMeldung";
			this.txtAkMeldung.Size = new System.Drawing.Size(126, 20);
			this.txtAkMeldung.TabIndex = 76;
			this.txtAkMeldung.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			//
			//tabAreas
			//
			this.tabAreas.Controls.Add(this.tabPage1To4);
			this.tabAreas.Controls.Add(this.tabPage5To8);
			this.tabAreas.Controls.Add(this.tabPage9To12);
			this.tabAreas.Controls.Add(this.tabPage13To16);
			this.tabAreas.Location = new System.Drawing.Point(12, 338);
			this.tabAreas.Name = "tabAreas";
			this.tabAreas.SelectedIndex = 0;
			this.tabAreas.Size = new System.Drawing.Size(787, 149);
			this.tabAreas.TabIndex = 91;
			//
			//tabPage1To4
			//
			this.tabPage1To4.Controls.Add(this.btnHg4);
			this.tabPage1To4.Controls.Add(this.btnHg3);
			this.tabPage1To4.Controls.Add(this.btnHg2);
			this.tabPage1To4.Controls.Add(this.btnHg1);
			this.tabPage1To4.Controls.Add(this.Label24);
			this.tabPage1To4.Controls.Add(this.Label25);
			this.tabPage1To4.Controls.Add(this.Label26);
			this.tabPage1To4.Controls.Add(this.Label27);
			this.tabPage1To4.Controls.Add(this.btnVg4);
			this.tabPage1To4.Controls.Add(this.btnVg3);
			this.tabPage1To4.Controls.Add(this.btnVg2);
			this.tabPage1To4.Controls.Add(this.btnVg1);
			this.tabPage1To4.Controls.Add(this.Label20);
			this.tabPage1To4.Controls.Add(this.Label21);
			this.tabPage1To4.Controls.Add(this.Label22);
			this.tabPage1To4.Controls.Add(this.Label23);
			this.tabPage1To4.Controls.Add(this.txtBis4);
			this.tabPage1To4.Controls.Add(this.txtBis3);
			this.tabPage1To4.Controls.Add(this.txtBis2);
			this.tabPage1To4.Controls.Add(this.txtBis1);
			this.tabPage1To4.Controls.Add(this.Label16);
			this.tabPage1To4.Controls.Add(this.Label17);
			this.tabPage1To4.Controls.Add(this.Label18);
			this.tabPage1To4.Controls.Add(this.Label19);
			this.tabPage1To4.Controls.Add(this.txtVon4);
			this.tabPage1To4.Controls.Add(this.txtVon3);
			this.tabPage1To4.Controls.Add(this.txtVon2);
			this.tabPage1To4.Controls.Add(this.txtVon1);
			this.tabPage1To4.Controls.Add(this.Label12);
			this.tabPage1To4.Controls.Add(this.Label13);
			this.tabPage1To4.Controls.Add(this.Label14);
			this.tabPage1To4.Controls.Add(this.Label15);
			this.tabPage1To4.Controls.Add(this.txtBez4);
			this.tabPage1To4.Controls.Add(this.txtBez3);
			this.tabPage1To4.Controls.Add(this.txtBez2);
			this.tabPage1To4.Controls.Add(this.txtBez1);
			this.tabPage1To4.Controls.Add(this.Label4);
			this.tabPage1To4.Controls.Add(this.Label3);
			this.tabPage1To4.Controls.Add(this.Label2);
			this.tabPage1To4.Controls.Add(this.Label1);
			this.tabPage1To4.Location = new System.Drawing.Point(4, 22);
			this.tabPage1To4.Name = "tabPage1To4";
			this.tabPage1To4.Padding = new System.Windows.Forms.Padding(3);
			this.tabPage1To4.Size = new System.Drawing.Size(779, 123);
			this.tabPage1To4.TabIndex = 10;
			this.tabPage1To4.Text = "*frmOption_MeldeSystem_Area1To4";
			this.tabPage1To4.UseVisualStyleBackColor = true;
			//
			//btnHg4
			//
			this.btnHg4.BackColor = System.Drawing.Color.White;
			this.btnHg4.Location = new System.Drawing.Point(608, 89);
			this.btnHg4.Name = "btnHg4";
			this.btnHg4.Size = new System.Drawing.Size(25, 23);
			this.btnHg4.TabIndex = 113;
			this.btnHg4.UseVisualStyleBackColor = false;
			//
			//btnHg3
			//
			this.btnHg3.BackColor = System.Drawing.Color.White;
			this.btnHg3.Location = new System.Drawing.Point(607, 63);
			this.btnHg3.Name = "btnHg3";
			this.btnHg3.Size = new System.Drawing.Size(26, 20);
			this.btnHg3.TabIndex = 112;
			this.btnHg3.UseVisualStyleBackColor = false;
			//
			//btnHg2
			//
			this.btnHg2.BackColor = System.Drawing.Color.White;
			this.btnHg2.Location = new System.Drawing.Point(608, 36);
			this.btnHg2.Name = "btnHg2";
			this.btnHg2.Size = new System.Drawing.Size(25, 21);
			this.btnHg2.TabIndex = 111;
			this.btnHg2.UseVisualStyleBackColor = false;
			//
			//btnHg1
			//
			this.btnHg1.BackColor = System.Drawing.Color.White;
			this.btnHg1.Location = new System.Drawing.Point(607, 10);
			this.btnHg1.Name = "btnHg1";
			this.btnHg1.Size = new System.Drawing.Size(26, 20);
			this.btnHg1.TabIndex = 110;
			this.btnHg1.UseVisualStyleBackColor = false;
			//
			//Label24
			//
			this.Label24.AutoSize = true;
			this.Label24.Location = new System.Drawing.Point(577, 95);
			this.Label24.Name = "Label24";
			this.Label24.Size = new System.Drawing.Size(191, 13);
			this.Label24.TabIndex = 109;
			this.Label24.Text = "*frmOption_MeldeSystem_BackGround";
			//
			//Label25
			//
			this.Label25.AutoSize = true;
			this.Label25.Location = new System.Drawing.Point(577, 69);
			this.Label25.Name = "Label25";
			this.Label25.Size = new System.Drawing.Size(191, 13);
			this.Label25.TabIndex = 108;
			this.Label25.Text = "*frmOption_MeldeSystem_BackGround";
			//
			//Label26
			//
			this.Label26.AutoSize = true;
			this.Label26.Location = new System.Drawing.Point(577, 43);
			this.Label26.Name = "Label26";
			this.Label26.Size = new System.Drawing.Size(191, 13);
			this.Label26.TabIndex = 107;
			this.Label26.Text = "*frmOption_MeldeSystem_BackGround";
			//
			//Label27
			//
			this.Label27.AutoSize = true;
			this.Label27.Location = new System.Drawing.Point(577, 17);
			this.Label27.Name = "Label27";
			this.Label27.Size = new System.Drawing.Size(191, 13);
			this.Label27.TabIndex = 106;
			this.Label27.Text = "*frmOption_MeldeSystem_BackGround";
			//
			//btnVg4
			//
			this.btnVg4.BackColor = System.Drawing.Color.Black;
			this.btnVg4.Location = new System.Drawing.Point(537, 89);
			this.btnVg4.Name = "btnVg4";
			this.btnVg4.Size = new System.Drawing.Size(25, 23);
			this.btnVg4.TabIndex = 105;
			this.btnVg4.UseVisualStyleBackColor = false;
			//
			//btnVg3
			//
			this.btnVg3.BackColor = System.Drawing.Color.Black;
			this.btnVg3.Location = new System.Drawing.Point(536, 63);
			this.btnVg3.Name = "btnVg3";
			this.btnVg3.Size = new System.Drawing.Size(26, 20);
			this.btnVg3.TabIndex = 104;
			this.btnVg3.UseVisualStyleBackColor = false;
			//
			//btnVg2
			//
			this.btnVg2.BackColor = System.Drawing.Color.Black;
			this.btnVg2.Location = new System.Drawing.Point(537, 36);
			this.btnVg2.Name = "btnVg2";
			this.btnVg2.Size = new System.Drawing.Size(25, 21);
			this.btnVg2.TabIndex = 103;
			this.btnVg2.UseVisualStyleBackColor = false;
			//
			//btnVg1
			//
			this.btnVg1.BackColor = System.Drawing.Color.Black;
			this.btnVg1.Location = new System.Drawing.Point(536, 10);
			this.btnVg1.Name = "btnVg1";
			this.btnVg1.Size = new System.Drawing.Size(26, 20);
			this.btnVg1.TabIndex = 102;
			this.btnVg1.UseVisualStyleBackColor = false;
			//
			//Label20
			//
			this.Label20.AutoSize = true;
			this.Label20.Location = new System.Drawing.Point(510, 92);
			this.Label20.Name = "Label20";
			this.Label20.Size = new System.Drawing.Size(187, 13);
			this.Label20.TabIndex = 101;
			this.Label20.Text = "*frmOption_MeldeSystem_ForeGround";
			//
			//Label21
			//
			this.Label21.AutoSize = true;
			this.Label21.Location = new System.Drawing.Point(510, 66);
			this.Label21.Name = "Label21";
			this.Label21.Size = new System.Drawing.Size(187, 13);
			this.Label21.TabIndex = 100;
			this.Label21.Text = "*frmOption_MeldeSystem_ForeGround";
			//
			//Label22
			//
			this.Label22.AutoSize = true;
			this.Label22.Location = new System.Drawing.Point(510, 40);
			this.Label22.Name = "Label22";
			this.Label22.Size = new System.Drawing.Size(187, 13);
			this.Label22.TabIndex = 99;
			this.Label22.Text = "*frmOption_MeldeSystem_ForeGround";
			//
			//Label23
			//
			this.Label23.AutoSize = true;
			this.Label23.Location = new System.Drawing.Point(510, 14);
			this.Label23.Name = "Label23";
			this.Label23.Size = new System.Drawing.Size(187, 13);
			this.Label23.TabIndex = 98;
			this.Label23.Text = "*frmOption_MeldeSystem_ForeGround";
			//
			//txtBis4
			//
			this.txtBis4.Location = new System.Drawing.Point(447, 89);
			this.txtBis4.MaxLength = 4;
			this.txtBis4.Name = "txtBis4";
			this.txtBis4.Size = new System.Drawing.Size(48, 20);
			this.txtBis4.TabIndex = 93;
			//
			//txtBis3
			//
			this.txtBis3.Location = new System.Drawing.Point(447, 63);
			this.txtBis3.MaxLength = 4;
			this.txtBis3.Name = "txtBis3";
			this.txtBis3.Size = new System.Drawing.Size(48, 20);
			this.txtBis3.TabIndex = 91;
			//
			//txtBis2
			//
			this.txtBis2.Location = new System.Drawing.Point(447, 37);
			this.txtBis2.MaxLength = 4;
			this.txtBis2.Name = "txtBis2";
			this.txtBis2.Size = new System.Drawing.Size(48, 20);
			this.txtBis2.TabIndex = 89;
			//
			//txtBis1
			//
			this.txtBis1.Location = new System.Drawing.Point(447, 11);
			this.txtBis1.MaxLength = 4;
			this.txtBis1.Name = "txtBis1";
			this.txtBis1.Size = new System.Drawing.Size(48, 20);
			this.txtBis1.TabIndex = 87;
			//
			//Label16
			//
			this.Label16.AutoSize = true;
			this.Label16.Location = new System.Drawing.Point(417, 92);
			this.Label16.Name = "Label16";
			this.Label16.Size = new System.Drawing.Size(154, 13);
			this.Label16.TabIndex = 93;
			this.Label16.Text = "*frmOption_MeldeSystem_lblTo";
			//
			//Label17
			//
			this.Label17.AutoSize = true;
			this.Label17.Location = new System.Drawing.Point(417, 66);
			this.Label17.Name = "Label17";
			this.Label17.Size = new System.Drawing.Size(154, 13);
			this.Label17.TabIndex = 92;
			this.Label17.Text = "*frmOption_MeldeSystem_lblTo";
			//
			//Label18
			//
			this.Label18.AutoSize = true;
			this.Label18.Location = new System.Drawing.Point(417, 40);
			this.Label18.Name = "Label18";
			this.Label18.Size = new System.Drawing.Size(154, 13);
			this.Label18.TabIndex = 91;
			this.Label18.Text = "*frmOption_MeldeSystem_lblTo";
			//
			//Label19
			//
			this.Label19.AutoSize = true;
			this.Label19.Location = new System.Drawing.Point(417, 14);
			this.Label19.Name = "Label19";
			this.Label19.Size = new System.Drawing.Size(154, 13);
			this.Label19.TabIndex = 90;
			this.Label19.Text = "*frmOption_MeldeSystem_lblTo";
			//
			//txtVon4
			//
			this.txtVon4.Location = new System.Drawing.Point(365, 89);
			this.txtVon4.MaxLength = 4;
			this.txtVon4.Name = "txtVon4";
			this.txtVon4.Size = new System.Drawing.Size(48, 20);
			this.txtVon4.TabIndex = 92;
			//
			//txtVon3
			//
			this.txtVon3.Location = new System.Drawing.Point(365, 63);
			this.txtVon3.MaxLength = 4;
			this.txtVon3.Name = "txtVon3";
			this.txtVon3.Size = new System.Drawing.Size(48, 20);
			this.txtVon3.TabIndex = 90;
			//
			//txtVon2
			//
			this.txtVon2.Location = new System.Drawing.Point(365, 37);
			this.txtVon2.MaxLength = 4;
			this.txtVon2.Name = "txtVon2";
			this.txtVon2.Size = new System.Drawing.Size(48, 20);
			this.txtVon2.TabIndex = 88;
			//
			//txtVon1
			//
			this.txtVon1.Location = new System.Drawing.Point(365, 11);
			this.txtVon1.MaxLength = 4;
			this.txtVon1.Name = "txtVon1";
			this.txtVon1.Size = new System.Drawing.Size(48, 20);
			this.txtVon1.TabIndex = 86;
			//
			//Label12
			//
			this.Label12.AutoSize = true;
			this.Label12.Location = new System.Drawing.Point(323, 92);
			this.Label12.Name = "Label12";
			this.Label12.Size = new System.Drawing.Size(164, 13);
			this.Label12.TabIndex = 85;
			this.Label12.Text = "*frmOption_MeldeSystem_lblFrom";
			//
			//Label13
			//
			this.Label13.AutoSize = true;
			this.Label13.Location = new System.Drawing.Point(323, 66);
			this.Label13.Name = "Label13";
			this.Label13.Size = new System.Drawing.Size(164, 13);
			this.Label13.TabIndex = 84;
			this.Label13.Text = "*frmOption_MeldeSystem_lblFrom";
			//
			//Label14
			//
			this.Label14.AutoSize = true;
			this.Label14.Location = new System.Drawing.Point(323, 40);
			this.Label14.Name = "Label14";
			this.Label14.Size = new System.Drawing.Size(164, 13);
			this.Label14.TabIndex = 83;
			this.Label14.Text = "*frmOption_MeldeSystem_lblFrom";
			//
			//Label15
			//
			this.Label15.AutoSize = true;
			this.Label15.Location = new System.Drawing.Point(323, 14);
			this.Label15.Name = "Label15";
			this.Label15.Size = new System.Drawing.Size(164, 13);
			this.Label15.TabIndex = 82;
			this.Label15.Text = "*frmOption_MeldeSystem_lblFrom";
			//
			//txtBez4
			//
			this.txtBez4.Location = new System.Drawing.Point(87, 89);
			this.txtBez4.MaxLength = 30;
			this.txtBez4.Name = "txtBez4";
			this.txtBez4.Size = new System.Drawing.Size(230, 20);
			this.txtBez4.TabIndex = 81;
			//
			//txtBez3
			//
			this.txtBez3.Location = new System.Drawing.Point(87, 63);
			this.txtBez3.MaxLength = 30;
			this.txtBez3.Name = "txtBez3";
			this.txtBez3.Size = new System.Drawing.Size(230, 20);
			this.txtBez3.TabIndex = 80;
			//
			//txtBez2
			//
			this.txtBez2.Location = new System.Drawing.Point(87, 37);
			this.txtBez2.MaxLength = 30;
			this.txtBez2.Name = "txtBez2";
			this.txtBez2.Size = new System.Drawing.Size(230, 20);
			this.txtBez2.TabIndex = 79;
			//
			//txtBez1
			//
			this.txtBez1.Location = new System.Drawing.Point(87, 11);
			this.txtBez1.MaxLength = 30;
			this.txtBez1.Name = "txtBez1";
			this.txtBez1.Size = new System.Drawing.Size(230, 20);
			this.txtBez1.TabIndex = 78;
			//
			//Label4
			//
			this.Label4.AutoSize = true;
			this.Label4.Location = new System.Drawing.Point(9, 92);
			this.Label4.Name = "Label4";
			this.Label4.Size = new System.Drawing.Size(169, 13);
			this.Label4.TabIndex = 73;
			this.Label4.Text = "*frmOption_MeldeSystem_lblArea4";
			//
			//Label3
			//
			this.Label3.AutoSize = true;
			this.Label3.Location = new System.Drawing.Point(9, 66);
			this.Label3.Name = "Label3";
			this.Label3.Size = new System.Drawing.Size(169, 13);
			this.Label3.TabIndex = 72;
			this.Label3.Text = "*frmOption_MeldeSystem_lblArea3";
			//
			//Label2
			//
			this.Label2.AutoSize = true;
			this.Label2.Location = new System.Drawing.Point(9, 40);
			this.Label2.Name = "Label2";
			this.Label2.Size = new System.Drawing.Size(169, 13);
			this.Label2.TabIndex = 71;
			this.Label2.Text = "*frmOption_MeldeSystem_lblArea2";
			//
			//Label1
			//
			this.Label1.AutoSize = true;
			this.Label1.Location = new System.Drawing.Point(9, 14);
			this.Label1.Name = "Label1";
			this.Label1.Size = new System.Drawing.Size(169, 13);
			this.Label1.TabIndex = 70;
			this.Label1.Text = "*frmOption_MeldeSystem_lblArea1";
			//
			//tabPage5To8
			//
			this.tabPage5To8.Controls.Add(this.btnHg8);
			this.tabPage5To8.Controls.Add(this.btnHg7);
			this.tabPage5To8.Controls.Add(this.btnHg6);
			this.tabPage5To8.Controls.Add(this.btnHg5);
			this.tabPage5To8.Controls.Add(this.Label5);
			this.tabPage5To8.Controls.Add(this.Label6);
			this.tabPage5To8.Controls.Add(this.Label7);
			this.tabPage5To8.Controls.Add(this.Label10);
			this.tabPage5To8.Controls.Add(this.btnVg8);
			this.tabPage5To8.Controls.Add(this.btnVg7);
			this.tabPage5To8.Controls.Add(this.btnVg6);
			this.tabPage5To8.Controls.Add(this.btnVg5);
			this.tabPage5To8.Controls.Add(this.Label11);
			this.tabPage5To8.Controls.Add(this.Label28);
			this.tabPage5To8.Controls.Add(this.Label29);
			this.tabPage5To8.Controls.Add(this.Label30);
			this.tabPage5To8.Controls.Add(this.txtBis8);
			this.tabPage5To8.Controls.Add(this.txtBis7);
			this.tabPage5To8.Controls.Add(this.txtBis6);
			this.tabPage5To8.Controls.Add(this.txtBis5);
			this.tabPage5To8.Controls.Add(this.Label31);
			this.tabPage5To8.Controls.Add(this.Label32);
			this.tabPage5To8.Controls.Add(this.Label33);
			this.tabPage5To8.Controls.Add(this.Label34);
			this.tabPage5To8.Controls.Add(this.txtVon8);
			this.tabPage5To8.Controls.Add(this.txtVon7);
			this.tabPage5To8.Controls.Add(this.txtVon6);
			this.tabPage5To8.Controls.Add(this.txtVon5);
			this.tabPage5To8.Controls.Add(this.Label35);
			this.tabPage5To8.Controls.Add(this.Label36);
			this.tabPage5To8.Controls.Add(this.Label37);
			this.tabPage5To8.Controls.Add(this.Label38);
			this.tabPage5To8.Controls.Add(this.txtBez8);
			this.tabPage5To8.Controls.Add(this.txtBez7);
			this.tabPage5To8.Controls.Add(this.txtBez6);
			this.tabPage5To8.Controls.Add(this.txtBez5);
			this.tabPage5To8.Controls.Add(this.Label39);
			this.tabPage5To8.Controls.Add(this.Label40);
			this.tabPage5To8.Controls.Add(this.Label41);
			this.tabPage5To8.Controls.Add(this.Label42);
			this.tabPage5To8.Location = new System.Drawing.Point(4, 22);
			this.tabPage5To8.Name = "tabPage5To8";
			this.tabPage5To8.Padding = new System.Windows.Forms.Padding(3);
			this.tabPage5To8.Size = new System.Drawing.Size(779, 123);
			this.tabPage5To8.TabIndex = 11;
			this.tabPage5To8.Text = "*frmOption_MeldeSystem_Area5To8";
			this.tabPage5To8.UseVisualStyleBackColor = true;
			//
			//btnHg8
			//
			this.btnHg8.BackColor = System.Drawing.Color.White;
			this.btnHg8.Location = new System.Drawing.Point(608, 89);
			this.btnHg8.Name = "btnHg8";
			this.btnHg8.Size = new System.Drawing.Size(25, 23);
			this.btnHg8.TabIndex = 153;
			this.btnHg8.UseVisualStyleBackColor = false;
			//
			//btnHg7
			//
			this.btnHg7.BackColor = System.Drawing.Color.White;
			this.btnHg7.Location = new System.Drawing.Point(607, 63);
			this.btnHg7.Name = "btnHg7";
			this.btnHg7.Size = new System.Drawing.Size(26, 20);
			this.btnHg7.TabIndex = 152;
			this.btnHg7.UseVisualStyleBackColor = false;
			//
			//btnHg6
			//
			this.btnHg6.BackColor = System.Drawing.Color.White;
			this.btnHg6.Location = new System.Drawing.Point(608, 36);
			this.btnHg6.Name = "btnHg6";
			this.btnHg6.Size = new System.Drawing.Size(25, 21);
			this.btnHg6.TabIndex = 151;
			this.btnHg6.UseVisualStyleBackColor = false;
			//
			//btnHg5
			//
			this.btnHg5.BackColor = System.Drawing.Color.White;
			this.btnHg5.Location = new System.Drawing.Point(607, 10);
			this.btnHg5.Name = "btnHg5";
			this.btnHg5.Size = new System.Drawing.Size(26, 20);
			this.btnHg5.TabIndex = 150;
			this.btnHg5.UseVisualStyleBackColor = false;
			//
			//Label5
			//
			this.Label5.AutoSize = true;
			this.Label5.Location = new System.Drawing.Point(577, 95);
			this.Label5.Name = "Label5";
			this.Label5.Size = new System.Drawing.Size(191, 13);
			this.Label5.TabIndex = 149;
			this.Label5.Text = "*frmOption_MeldeSystem_BackGround";
			//
			//Label6
			//
			this.Label6.AutoSize = true;
			this.Label6.Location = new System.Drawing.Point(577, 69);
			this.Label6.Name = "Label6";
			this.Label6.Size = new System.Drawing.Size(191, 13);
			this.Label6.TabIndex = 148;
			this.Label6.Text = "*frmOption_MeldeSystem_BackGround";
			//
			//Label7
			//
			this.Label7.AutoSize = true;
			this.Label7.Location = new System.Drawing.Point(577, 43);
			this.Label7.Name = "Label7";
			this.Label7.Size = new System.Drawing.Size(191, 13);
			this.Label7.TabIndex = 147;
			this.Label7.Text = "*frmOption_MeldeSystem_BackGround";
			//
			//Label10
			//
			this.Label10.AutoSize = true;
			this.Label10.Location = new System.Drawing.Point(577, 17);
			this.Label10.Name = "Label10";
			this.Label10.Size = new System.Drawing.Size(191, 13);
			this.Label10.TabIndex = 146;
			this.Label10.Text = "*frmOption_MeldeSystem_BackGround";
			//
			//btnVg8
			//
			this.btnVg8.BackColor = System.Drawing.Color.Black;
			this.btnVg8.Location = new System.Drawing.Point(537, 89);
			this.btnVg8.Name = "btnVg8";
			this.btnVg8.Size = new System.Drawing.Size(25, 23);
			this.btnVg8.TabIndex = 145;
			this.btnVg8.UseVisualStyleBackColor = false;
			//
			//btnVg7
			//
			this.btnVg7.BackColor = System.Drawing.Color.Black;
			this.btnVg7.Location = new System.Drawing.Point(536, 63);
			this.btnVg7.Name = "btnVg7";
			this.btnVg7.Size = new System.Drawing.Size(26, 20);
			this.btnVg7.TabIndex = 144;
			this.btnVg7.UseVisualStyleBackColor = false;
			//
			//btnVg6
			//
			this.btnVg6.BackColor = System.Drawing.Color.Black;
			this.btnVg6.Location = new System.Drawing.Point(537, 36);
			this.btnVg6.Name = "btnVg6";
			this.btnVg6.Size = new System.Drawing.Size(25, 21);
			this.btnVg6.TabIndex = 143;
			this.btnVg6.UseVisualStyleBackColor = false;
			//
			//btnVg5
			//
			this.btnVg5.BackColor = System.Drawing.Color.Black;
			this.btnVg5.Location = new System.Drawing.Point(536, 10);
			this.btnVg5.Name = "btnVg5";
			this.btnVg5.Size = new System.Drawing.Size(26, 20);
			this.btnVg5.TabIndex = 142;
			this.btnVg5.UseVisualStyleBackColor = false;
			//
			//Label11
			//
			this.Label11.AutoSize = true;
			this.Label11.Location = new System.Drawing.Point(510, 92);
			this.Label11.Name = "Label11";
			this.Label11.Size = new System.Drawing.Size(187, 13);
			this.Label11.TabIndex = 141;
			this.Label11.Text = "*frmOption_MeldeSystem_ForeGround";
			//
			//Label28
			//
			this.Label28.AutoSize = true;
			this.Label28.Location = new System.Drawing.Point(510, 66);
			this.Label28.Name = "Label28";
			this.Label28.Size = new System.Drawing.Size(187, 13);
			this.Label28.TabIndex = 140;
			this.Label28.Text = "*frmOption_MeldeSystem_ForeGround";
			//
			//Label29
			//
			this.Label29.AutoSize = true;
			this.Label29.Location = new System.Drawing.Point(510, 40);
			this.Label29.Name = "Label29";
			this.Label29.Size = new System.Drawing.Size(187, 13);
			this.Label29.TabIndex = 139;
			this.Label29.Text = "*frmOption_MeldeSystem_ForeGround";
			//
			//Label30
			//
			this.Label30.AutoSize = true;
			this.Label30.Location = new System.Drawing.Point(510, 14);
			this.Label30.Name = "Label30";
			this.Label30.Size = new System.Drawing.Size(187, 13);
			this.Label30.TabIndex = 138;
			this.Label30.Text = "*frmOption_MeldeSystem_ForeGround";
			//
			//txtBis8
			//
			this.txtBis8.Location = new System.Drawing.Point(447, 89);
			this.txtBis8.MaxLength = 4;
			this.txtBis8.Name = "txtBis8";
			this.txtBis8.Size = new System.Drawing.Size(48, 20);
			this.txtBis8.TabIndex = 137;
			//
			//txtBis7
			//
			this.txtBis7.Location = new System.Drawing.Point(447, 63);
			this.txtBis7.MaxLength = 4;
			this.txtBis7.Name = "txtBis7";
			this.txtBis7.Size = new System.Drawing.Size(48, 20);
			this.txtBis7.TabIndex = 136;
			//
			//txtBis6
			//
			this.txtBis6.Location = new System.Drawing.Point(447, 37);
			this.txtBis6.MaxLength = 4;
			this.txtBis6.Name = "txtBis6";
			this.txtBis6.Size = new System.Drawing.Size(48, 20);
			this.txtBis6.TabIndex = 135;
			//
			//txtBis5
			//
			this.txtBis5.Location = new System.Drawing.Point(447, 11);
			this.txtBis5.MaxLength = 4;
			this.txtBis5.Name = "txtBis5";
			this.txtBis5.Size = new System.Drawing.Size(48, 20);
			this.txtBis5.TabIndex = 134;
			//
			//Label31
			//
			this.Label31.AutoSize = true;
			this.Label31.Location = new System.Drawing.Point(417, 92);
			this.Label31.Name = "Label31";
			this.Label31.Size = new System.Drawing.Size(154, 13);
			this.Label31.TabIndex = 133;
			this.Label31.Text = "*frmOption_MeldeSystem_lblTo";
			//
			//Label32
			//
			this.Label32.AutoSize = true;
			this.Label32.Location = new System.Drawing.Point(417, 66);
			this.Label32.Name = "Label32";
			this.Label32.Size = new System.Drawing.Size(154, 13);
			this.Label32.TabIndex = 132;
			this.Label32.Text = "*frmOption_MeldeSystem_lblTo";
			//
			//Label33
			//
			this.Label33.AutoSize = true;
			this.Label33.Location = new System.Drawing.Point(417, 40);
			this.Label33.Name = "Label33";
			this.Label33.Size = new System.Drawing.Size(154, 13);
			this.Label33.TabIndex = 131;
			this.Label33.Text = "*frmOption_MeldeSystem_lblTo";
			//
			//Label34
			//
			this.Label34.AutoSize = true;
			this.Label34.Location = new System.Drawing.Point(417, 14);
			this.Label34.Name = "Label34";
			this.Label34.Size = new System.Drawing.Size(154, 13);
			this.Label34.TabIndex = 130;
			this.Label34.Text = "*frmOption_MeldeSystem_lblTo";
			//
			//txtVon8
			//
			this.txtVon8.Location = new System.Drawing.Point(365, 89);
			this.txtVon8.MaxLength = 4;
			this.txtVon8.Name = "txtVon8";
			this.txtVon8.Size = new System.Drawing.Size(48, 20);
			this.txtVon8.TabIndex = 129;
			//
			//txtVon7
			//
			this.txtVon7.Location = new System.Drawing.Point(365, 63);
			this.txtVon7.MaxLength = 4;
			this.txtVon7.Name = "txtVon7";
			this.txtVon7.Size = new System.Drawing.Size(48, 20);
			this.txtVon7.TabIndex = 128;
			//
			//txtVon6
			//
			this.txtVon6.Location = new System.Drawing.Point(365, 37);
			this.txtVon6.MaxLength = 4;
			this.txtVon6.Name = "txtVon6";
			this.txtVon6.Size = new System.Drawing.Size(48, 20);
			this.txtVon6.TabIndex = 127;
			//
			//txtVon5
			//
			this.txtVon5.Location = new System.Drawing.Point(365, 11);
			this.txtVon5.MaxLength = 4;
			this.txtVon5.Name = "txtVon5";
			this.txtVon5.Size = new System.Drawing.Size(48, 20);
			this.txtVon5.TabIndex = 126;
			//
			//Label35
			//
			this.Label35.AutoSize = true;
			this.Label35.Location = new System.Drawing.Point(323, 92);
			this.Label35.Name = "Label35";
			this.Label35.Size = new System.Drawing.Size(164, 13);
			this.Label35.TabIndex = 125;
			this.Label35.Text = "*frmOption_MeldeSystem_lblFrom";
			//
			//Label36
			//
			this.Label36.AutoSize = true;
			this.Label36.Location = new System.Drawing.Point(323, 66);
			this.Label36.Name = "Label36";
			this.Label36.Size = new System.Drawing.Size(164, 13);
			this.Label36.TabIndex = 124;
			this.Label36.Text = "*frmOption_MeldeSystem_lblFrom";
			//
			//Label37
			//
			this.Label37.AutoSize = true;
			this.Label37.Location = new System.Drawing.Point(323, 40);
			this.Label37.Name = "Label37";
			this.Label37.Size = new System.Drawing.Size(164, 13);
			this.Label37.TabIndex = 123;
			this.Label37.Text = "*frmOption_MeldeSystem_lblFrom";
			//
			//Label38
			//
			this.Label38.AutoSize = true;
			this.Label38.Location = new System.Drawing.Point(323, 14);
			this.Label38.Name = "Label38";
			this.Label38.Size = new System.Drawing.Size(164, 13);
			this.Label38.TabIndex = 122;
			this.Label38.Text = "*frmOption_MeldeSystem_lblFrom";
			//
			//txtBez8
			//
			this.txtBez8.Location = new System.Drawing.Point(87, 89);
			this.txtBez8.MaxLength = 30;
			this.txtBez8.Name = "txtBez8";
			this.txtBez8.Size = new System.Drawing.Size(230, 20);
			this.txtBez8.TabIndex = 121;
			//
			//txtBez7
			//
			this.txtBez7.Location = new System.Drawing.Point(87, 63);
			this.txtBez7.MaxLength = 30;
			this.txtBez7.Name = "txtBez7";
			this.txtBez7.Size = new System.Drawing.Size(230, 20);
			this.txtBez7.TabIndex = 120;
			//
			//txtBez6
			//
			this.txtBez6.Location = new System.Drawing.Point(87, 37);
			this.txtBez6.MaxLength = 30;
			this.txtBez6.Name = "txtBez6";
			this.txtBez6.Size = new System.Drawing.Size(230, 20);
			this.txtBez6.TabIndex = 119;
			//
			//txtBez5
			//
			this.txtBez5.Location = new System.Drawing.Point(87, 11);
			this.txtBez5.MaxLength = 30;
			this.txtBez5.Name = "txtBez5";
			this.txtBez5.Size = new System.Drawing.Size(230, 20);
			this.txtBez5.TabIndex = 118;
			//
			//Label39
			//
			this.Label39.AutoSize = true;
			this.Label39.Location = new System.Drawing.Point(9, 92);
			this.Label39.Name = "Label39";
			this.Label39.Size = new System.Drawing.Size(169, 13);
			this.Label39.TabIndex = 117;
			this.Label39.Text = "*frmOption_MeldeSystem_lblArea8";
			//
			//Label40
			//
			this.Label40.AutoSize = true;
			this.Label40.Location = new System.Drawing.Point(9, 66);
			this.Label40.Name = "Label40";
			this.Label40.Size = new System.Drawing.Size(169, 13);
			this.Label40.TabIndex = 116;
			this.Label40.Text = "*frmOption_MeldeSystem_lblArea7";
			//
			//Label41
			//
			this.Label41.AutoSize = true;
			this.Label41.Location = new System.Drawing.Point(9, 40);
			this.Label41.Name = "Label41";
			this.Label41.Size = new System.Drawing.Size(169, 13);
			this.Label41.TabIndex = 115;
			this.Label41.Text = "*frmOption_MeldeSystem_lblArea6";
			//
			//Label42
			//
			this.Label42.AutoSize = true;
			this.Label42.Location = new System.Drawing.Point(9, 14);
			this.Label42.Name = "Label42";
			this.Label42.Size = new System.Drawing.Size(169, 13);
			this.Label42.TabIndex = 114;
			this.Label42.Text = "*frmOption_MeldeSystem_lblArea5";
			//
			//tabPage9To12
			//
			this.tabPage9To12.Controls.Add(this.btnHg12);
			this.tabPage9To12.Controls.Add(this.btnHg11);
			this.tabPage9To12.Controls.Add(this.btnHg10);
			this.tabPage9To12.Controls.Add(this.btnHg9);
			this.tabPage9To12.Controls.Add(this.Label43);
			this.tabPage9To12.Controls.Add(this.Label44);
			this.tabPage9To12.Controls.Add(this.Label45);
			this.tabPage9To12.Controls.Add(this.Label46);
			this.tabPage9To12.Controls.Add(this.btnVg12);
			this.tabPage9To12.Controls.Add(this.btnVg11);
			this.tabPage9To12.Controls.Add(this.btnVg10);
			this.tabPage9To12.Controls.Add(this.btnVg9);
			this.tabPage9To12.Controls.Add(this.Label47);
			this.tabPage9To12.Controls.Add(this.Label48);
			this.tabPage9To12.Controls.Add(this.Label49);
			this.tabPage9To12.Controls.Add(this.Label50);
			this.tabPage9To12.Controls.Add(this.txtBis12);
			this.tabPage9To12.Controls.Add(this.txtBis11);
			this.tabPage9To12.Controls.Add(this.txtBis10);
			this.tabPage9To12.Controls.Add(this.txtBis9);
			this.tabPage9To12.Controls.Add(this.Label51);
			this.tabPage9To12.Controls.Add(this.Label52);
			this.tabPage9To12.Controls.Add(this.Label53);
			this.tabPage9To12.Controls.Add(this.Label54);
			this.tabPage9To12.Controls.Add(this.txtVon12);
			this.tabPage9To12.Controls.Add(this.txtVon11);
			this.tabPage9To12.Controls.Add(this.txtVon10);
			this.tabPage9To12.Controls.Add(this.txtVon9);
			this.tabPage9To12.Controls.Add(this.Label55);
			this.tabPage9To12.Controls.Add(this.Label56);
			this.tabPage9To12.Controls.Add(this.Label57);
			this.tabPage9To12.Controls.Add(this.Label58);
			this.tabPage9To12.Controls.Add(this.txtBez12);
			this.tabPage9To12.Controls.Add(this.txtBez11);
			this.tabPage9To12.Controls.Add(this.txtBez10);
			this.tabPage9To12.Controls.Add(this.txtBez9);
			this.tabPage9To12.Controls.Add(this.Label59);
			this.tabPage9To12.Controls.Add(this.Label60);
			this.tabPage9To12.Controls.Add(this.Label61);
			this.tabPage9To12.Controls.Add(this.Label62);
			this.tabPage9To12.Location = new System.Drawing.Point(4, 22);
			this.tabPage9To12.Name = "tabPage9To12";
			this.tabPage9To12.Padding = new System.Windows.Forms.Padding(3);
			this.tabPage9To12.Size = new System.Drawing.Size(779, 123);
			this.tabPage9To12.TabIndex = 12;
			this.tabPage9To12.Text = "*frmOption_MeldeSystem_Area9To12";
			this.tabPage9To12.UseVisualStyleBackColor = true;
			//
			//btnHg12
			//
			this.btnHg12.BackColor = System.Drawing.Color.White;
			this.btnHg12.Location = new System.Drawing.Point(608, 89);
			this.btnHg12.Name = "btnHg12";
			this.btnHg12.Size = new System.Drawing.Size(25, 23);
			this.btnHg12.TabIndex = 153;
			this.btnHg12.UseVisualStyleBackColor = false;
			//
			//btnHg11
			//
			this.btnHg11.BackColor = System.Drawing.Color.White;
			this.btnHg11.Location = new System.Drawing.Point(607, 63);
			this.btnHg11.Name = "btnHg11";
			this.btnHg11.Size = new System.Drawing.Size(26, 20);
			this.btnHg11.TabIndex = 152;
			this.btnHg11.UseVisualStyleBackColor = false;
			//
			//btnHg10
			//
			this.btnHg10.BackColor = System.Drawing.Color.White;
			this.btnHg10.Location = new System.Drawing.Point(608, 36);
			this.btnHg10.Name = "btnHg10";
			this.btnHg10.Size = new System.Drawing.Size(25, 21);
			this.btnHg10.TabIndex = 151;
			this.btnHg10.UseVisualStyleBackColor = false;
			//
			//btnHg9
			//
			this.btnHg9.BackColor = System.Drawing.Color.White;
			this.btnHg9.Location = new System.Drawing.Point(607, 10);
			this.btnHg9.Name = "btnHg9";
			this.btnHg9.Size = new System.Drawing.Size(26, 20);
			this.btnHg9.TabIndex = 150;
			this.btnHg9.UseVisualStyleBackColor = false;
			//
			//Label43
			//
			this.Label43.AutoSize = true;
			this.Label43.Location = new System.Drawing.Point(577, 95);
			this.Label43.Name = "Label43";
			this.Label43.Size = new System.Drawing.Size(191, 13);
			this.Label43.TabIndex = 149;
			this.Label43.Text = "*frmOption_MeldeSystem_BackGround";
			//
			//Label44
			//
			this.Label44.AutoSize = true;
			this.Label44.Location = new System.Drawing.Point(577, 69);
			this.Label44.Name = "Label44";
			this.Label44.Size = new System.Drawing.Size(191, 13);
			this.Label44.TabIndex = 148;
			this.Label44.Text = "*frmOption_MeldeSystem_BackGround";
			//
			//Label45
			//
			this.Label45.AutoSize = true;
			this.Label45.Location = new System.Drawing.Point(577, 43);
			this.Label45.Name = "Label45";
			this.Label45.Size = new System.Drawing.Size(191, 13);
			this.Label45.TabIndex = 147;
			this.Label45.Text = "*frmOption_MeldeSystem_BackGround";
			//
			//Label46
			//
			this.Label46.AutoSize = true;
			this.Label46.Location = new System.Drawing.Point(577, 17);
			this.Label46.Name = "Label46";
			this.Label46.Size = new System.Drawing.Size(191, 13);
			this.Label46.TabIndex = 146;
			this.Label46.Text = "*frmOption_MeldeSystem_BackGround";
			//
			//btnVg12
			//
			this.btnVg12.BackColor = System.Drawing.Color.Black;
			this.btnVg12.Location = new System.Drawing.Point(537, 89);
			this.btnVg12.Name = "btnVg12";
			this.btnVg12.Size = new System.Drawing.Size(25, 23);
			this.btnVg12.TabIndex = 145;
			this.btnVg12.UseVisualStyleBackColor = false;
			//
			//btnVg11
			//
			this.btnVg11.BackColor = System.Drawing.Color.Black;
			this.btnVg11.Location = new System.Drawing.Point(536, 63);
			this.btnVg11.Name = "btnVg11";
			this.btnVg11.Size = new System.Drawing.Size(26, 20);
			this.btnVg11.TabIndex = 144;
			this.btnVg11.UseVisualStyleBackColor = false;
			//
			//btnVg10
			//
			this.btnVg10.BackColor = System.Drawing.Color.Black;
			this.btnVg10.Location = new System.Drawing.Point(537, 36);
			this.btnVg10.Name = "btnVg10";
			this.btnVg10.Size = new System.Drawing.Size(25, 21);
			this.btnVg10.TabIndex = 143;
			this.btnVg10.UseVisualStyleBackColor = false;
			//
			//btnVg9
			//
			this.btnVg9.BackColor = System.Drawing.Color.Black;
			this.btnVg9.Location = new System.Drawing.Point(536, 10);
			this.btnVg9.Name = "btnVg9";
			this.btnVg9.Size = new System.Drawing.Size(26, 20);
			this.btnVg9.TabIndex = 142;
			this.btnVg9.UseVisualStyleBackColor = false;
			//
			//Label47
			//
			this.Label47.AutoSize = true;
			this.Label47.Location = new System.Drawing.Point(510, 92);
			this.Label47.Name = "Label47";
			this.Label47.Size = new System.Drawing.Size(187, 13);
			this.Label47.TabIndex = 141;
			this.Label47.Text = "*frmOption_MeldeSystem_ForeGround";
			//
			//Label48
			//
			this.Label48.AutoSize = true;
			this.Label48.Location = new System.Drawing.Point(510, 66);
			this.Label48.Name = "Label48";
			this.Label48.Size = new System.Drawing.Size(187, 13);
			this.Label48.TabIndex = 140;
			this.Label48.Text = "*frmOption_MeldeSystem_ForeGround";
			//
			//Label49
			//
			this.Label49.AutoSize = true;
			this.Label49.Location = new System.Drawing.Point(510, 40);
			this.Label49.Name = "Label49";
			this.Label49.Size = new System.Drawing.Size(187, 13);
			this.Label49.TabIndex = 139;
			this.Label49.Text = "*frmOption_MeldeSystem_ForeGround";
			//
			//Label50
			//
			this.Label50.AutoSize = true;
			this.Label50.Location = new System.Drawing.Point(510, 14);
			this.Label50.Name = "Label50";
			this.Label50.Size = new System.Drawing.Size(187, 13);
			this.Label50.TabIndex = 138;
			this.Label50.Text = "*frmOption_MeldeSystem_ForeGround";
			//
			//txtBis12
			//
			this.txtBis12.Location = new System.Drawing.Point(447, 89);
			this.txtBis12.MaxLength = 4;
			this.txtBis12.Name = "txtBis12";
			this.txtBis12.Size = new System.Drawing.Size(48, 20);
			this.txtBis12.TabIndex = 137;
			//
			//txtBis11
			//
			this.txtBis11.Location = new System.Drawing.Point(447, 63);
			this.txtBis11.MaxLength = 4;
			this.txtBis11.Name = "txtBis11";
			this.txtBis11.Size = new System.Drawing.Size(48, 20);
			this.txtBis11.TabIndex = 136;
			//
			//txtBis10
			//
			this.txtBis10.Location = new System.Drawing.Point(447, 37);
			this.txtBis10.MaxLength = 4;
			this.txtBis10.Name = "txtBis10";
			this.txtBis10.Size = new System.Drawing.Size(48, 20);
			this.txtBis10.TabIndex = 135;
			//
			//txtBis9
			//
			this.txtBis9.Location = new System.Drawing.Point(447, 11);
			this.txtBis9.MaxLength = 4;
			this.txtBis9.Name = "txtBis9";
			this.txtBis9.Size = new System.Drawing.Size(48, 20);
			this.txtBis9.TabIndex = 134;
			//
			//Label51
			//
			this.Label51.AutoSize = true;
			this.Label51.Location = new System.Drawing.Point(417, 92);
			this.Label51.Name = "Label51";
			this.Label51.Size = new System.Drawing.Size(154, 13);
			this.Label51.TabIndex = 133;
			this.Label51.Text = "*frmOption_MeldeSystem_lblTo";
			//
			//Label52
			//
			this.Label52.AutoSize = true;
			this.Label52.Location = new System.Drawing.Point(417, 66);
			this.Label52.Name = "Label52";
			this.Label52.Size = new System.Drawing.Size(154, 13);
			this.Label52.TabIndex = 132;
			this.Label52.Text = "*frmOption_MeldeSystem_lblTo";
			//
			//Label53
			//
			this.Label53.AutoSize = true;
			this.Label53.Location = new System.Drawing.Point(417, 40);
			this.Label53.Name = "Label53";
			this.Label53.Size = new System.Drawing.Size(154, 13);
			this.Label53.TabIndex = 131;
			this.Label53.Text = "*frmOption_MeldeSystem_lblTo";
			//
			//Label54
			//
			this.Label54.AutoSize = true;
			this.Label54.Location = new System.Drawing.Point(417, 14);
			this.Label54.Name = "Label54";
			this.Label54.Size = new System.Drawing.Size(154, 13);
			this.Label54.TabIndex = 130;
			this.Label54.Text = "*frmOption_MeldeSystem_lblTo";
			//
			//txtVon12
			//
			this.txtVon12.Location = new System.Drawing.Point(365, 89);
			this.txtVon12.MaxLength = 4;
			this.txtVon12.Name = "txtVon12";
			this.txtVon12.Size = new System.Drawing.Size(48, 20);
			this.txtVon12.TabIndex = 129;
			//
			//txtVon11
			//
			this.txtVon11.Location = new System.Drawing.Point(365, 63);
			this.txtVon11.MaxLength = 4;
			this.txtVon11.Name = "txtVon11";
			this.txtVon11.Size = new System.Drawing.Size(48, 20);
			this.txtVon11.TabIndex = 128;
			//
			//txtVon10
			//
			this.txtVon10.Location = new System.Drawing.Point(365, 37);
			this.txtVon10.MaxLength = 4;
			this.txtVon10.Name = "txtVon10";
			this.txtVon10.Size = new System.Drawing.Size(48, 20);
			this.txtVon10.TabIndex = 127;
			//
			//txtVon9
			//
			this.txtVon9.Location = new System.Drawing.Point(365, 11);
			this.txtVon9.MaxLength = 4;
			this.txtVon9.Name = "txtVon9";
			this.txtVon9.Size = new System.Drawing.Size(48, 20);
			this.txtVon9.TabIndex = 126;
			//
			//Label55
			//
			this.Label55.AutoSize = true;
			this.Label55.Location = new System.Drawing.Point(323, 92);
			this.Label55.Name = "Label55";
			this.Label55.Size = new System.Drawing.Size(164, 13);
			this.Label55.TabIndex = 125;
			this.Label55.Text = "*frmOption_MeldeSystem_lblFrom";
			//
			//Label56
			//
			this.Label56.AutoSize = true;
			this.Label56.Location = new System.Drawing.Point(323, 66);
			this.Label56.Name = "Label56";
			this.Label56.Size = new System.Drawing.Size(164, 13);
			this.Label56.TabIndex = 124;
			this.Label56.Text = "*frmOption_MeldeSystem_lblFrom";
			//
			//Label57
			//
			this.Label57.AutoSize = true;
			this.Label57.Location = new System.Drawing.Point(323, 40);
			this.Label57.Name = "Label57";
			this.Label57.Size = new System.Drawing.Size(164, 13);
			this.Label57.TabIndex = 123;
			this.Label57.Text = "*frmOption_MeldeSystem_lblFrom";
			//
			//Label58
			//
			this.Label58.AutoSize = true;
			this.Label58.Location = new System.Drawing.Point(323, 14);
			this.Label58.Name = "Label58";
			this.Label58.Size = new System.Drawing.Size(164, 13);
			this.Label58.TabIndex = 122;
			this.Label58.Text = "*frmOption_MeldeSystem_lblFrom";
			//
			//txtBez12
			//
			this.txtBez12.Location = new System.Drawing.Point(87, 89);
			this.txtBez12.MaxLength = 30;
			this.txtBez12.Name = "txtBez12";
			this.txtBez12.Size = new System.Drawing.Size(230, 20);
			this.txtBez12.TabIndex = 121;
			//
			//txtBez11
			//
			this.txtBez11.Location = new System.Drawing.Point(87, 63);
			this.txtBez11.MaxLength = 30;
			this.txtBez11.Name = "txtBez11";
			this.txtBez11.Size = new System.Drawing.Size(230, 20);
			this.txtBez11.TabIndex = 120;
			//
			//txtBez10
			//
			this.txtBez10.Location = new System.Drawing.Point(87, 37);
			this.txtBez10.MaxLength = 30;
			this.txtBez10.Name = "txtBez10";
			this.txtBez10.Size = new System.Drawing.Size(230, 20);
			this.txtBez10.TabIndex = 119;
			//
			//txtBez9
			//
			this.txtBez9.Location = new System.Drawing.Point(87, 11);
			this.txtBez9.MaxLength = 30;
			this.txtBez9.Name = "txtBez9";
			this.txtBez9.Size = new System.Drawing.Size(230, 20);
			this.txtBez9.TabIndex = 118;
			//
			//Label59
			//
			this.Label59.AutoSize = true;
			this.Label59.Location = new System.Drawing.Point(9, 92);
			this.Label59.Name = "Label59";
			this.Label59.Size = new System.Drawing.Size(175, 13);
			this.Label59.TabIndex = 117;
			this.Label59.Text = "*frmOption_MeldeSystem_lblArea12";
			//
			//Label60
			//
			this.Label60.AutoSize = true;
			this.Label60.Location = new System.Drawing.Point(9, 66);
			this.Label60.Name = "Label60";
			this.Label60.Size = new System.Drawing.Size(175, 13);
			this.Label60.TabIndex = 116;
			this.Label60.Text = "*frmOption_MeldeSystem_lblArea11";
			//
			//Label61
			//
			this.Label61.AutoSize = true;
			this.Label61.Location = new System.Drawing.Point(9, 40);
			this.Label61.Name = "Label61";
			this.Label61.Size = new System.Drawing.Size(175, 13);
			this.Label61.TabIndex = 115;
			this.Label61.Text = "*frmOption_MeldeSystem_lblArea10";
			//
			//Label62
			//
			this.Label62.AutoSize = true;
			this.Label62.Location = new System.Drawing.Point(9, 14);
			this.Label62.Name = "Label62";
			this.Label62.Size = new System.Drawing.Size(169, 13);
			this.Label62.TabIndex = 114;
			this.Label62.Text = "*frmOption_MeldeSystem_lblArea9";
			//
			//tabPage13To16
			//
			this.tabPage13To16.Controls.Add(this.btnHg16);
			this.tabPage13To16.Controls.Add(this.btnHg15);
			this.tabPage13To16.Controls.Add(this.btnHg14);
			this.tabPage13To16.Controls.Add(this.btnHg13);
			this.tabPage13To16.Controls.Add(this.Label63);
			this.tabPage13To16.Controls.Add(this.Label64);
			this.tabPage13To16.Controls.Add(this.Label65);
			this.tabPage13To16.Controls.Add(this.Label66);
			this.tabPage13To16.Controls.Add(this.btnVg16);
			this.tabPage13To16.Controls.Add(this.btnVg15);
			this.tabPage13To16.Controls.Add(this.btnVg14);
			this.tabPage13To16.Controls.Add(this.btnVg13);
			this.tabPage13To16.Controls.Add(this.Label67);
			this.tabPage13To16.Controls.Add(this.Label68);
			this.tabPage13To16.Controls.Add(this.Label69);
			this.tabPage13To16.Controls.Add(this.Label70);
			this.tabPage13To16.Controls.Add(this.txtBis16);
			this.tabPage13To16.Controls.Add(this.txtBis15);
			this.tabPage13To16.Controls.Add(this.txtBis14);
			this.tabPage13To16.Controls.Add(this.txtBis13);
			this.tabPage13To16.Controls.Add(this.Label71);
			this.tabPage13To16.Controls.Add(this.Label72);
			this.tabPage13To16.Controls.Add(this.Label73);
			this.tabPage13To16.Controls.Add(this.Label74);
			this.tabPage13To16.Controls.Add(this.txtVon16);
			this.tabPage13To16.Controls.Add(this.txtVon15);
			this.tabPage13To16.Controls.Add(this.txtVon14);
			this.tabPage13To16.Controls.Add(this.txtVon13);
			this.tabPage13To16.Controls.Add(this.Label75);
			this.tabPage13To16.Controls.Add(this.Label76);
			this.tabPage13To16.Controls.Add(this.Label77);
			this.tabPage13To16.Controls.Add(this.Label78);
			this.tabPage13To16.Controls.Add(this.txtBez16);
			this.tabPage13To16.Controls.Add(this.txtBez15);
			this.tabPage13To16.Controls.Add(this.txtBez14);
			this.tabPage13To16.Controls.Add(this.txtBez13);
			this.tabPage13To16.Controls.Add(this.Label79);
			this.tabPage13To16.Controls.Add(this.Label80);
			this.tabPage13To16.Controls.Add(this.Label81);
			this.tabPage13To16.Controls.Add(this.Label82);
			this.tabPage13To16.Location = new System.Drawing.Point(4, 22);
			this.tabPage13To16.Name = "tabPage13To16";
			this.tabPage13To16.Padding = new System.Windows.Forms.Padding(3);
			this.tabPage13To16.Size = new System.Drawing.Size(779, 123);
			this.tabPage13To16.TabIndex = 13;
			this.tabPage13To16.Text = "*frmOption_MeldeSystem_Area13To16";
			this.tabPage13To16.UseVisualStyleBackColor = true;
			//
			//btnHg16
			//
			this.btnHg16.BackColor = System.Drawing.Color.White;
			this.btnHg16.Location = new System.Drawing.Point(608, 89);
			this.btnHg16.Name = "btnHg16";
			this.btnHg16.Size = new System.Drawing.Size(25, 23);
			this.btnHg16.TabIndex = 153;
			this.btnHg16.UseVisualStyleBackColor = false;
			//
			//btnHg15
			//
			this.btnHg15.BackColor = System.Drawing.Color.White;
			this.btnHg15.Location = new System.Drawing.Point(607, 63);
			this.btnHg15.Name = "btnHg15";
			this.btnHg15.Size = new System.Drawing.Size(26, 20);
			this.btnHg15.TabIndex = 152;
			this.btnHg15.UseVisualStyleBackColor = false;
			//
			//btnHg14
			//
			this.btnHg14.BackColor = System.Drawing.Color.White;
			this.btnHg14.Location = new System.Drawing.Point(608, 36);
			this.btnHg14.Name = "btnHg14";
			this.btnHg14.Size = new System.Drawing.Size(25, 21);
			this.btnHg14.TabIndex = 151;
			this.btnHg14.UseVisualStyleBackColor = false;
			//
			//btnHg13
			//
			this.btnHg13.BackColor = System.Drawing.Color.White;
			this.btnHg13.Location = new System.Drawing.Point(607, 10);
			this.btnHg13.Name = "btnHg13";
			this.btnHg13.Size = new System.Drawing.Size(26, 20);
			this.btnHg13.TabIndex = 150;
			this.btnHg13.UseVisualStyleBackColor = false;
			//
			//Label63
			//
			this.Label63.AutoSize = true;
			this.Label63.Location = new System.Drawing.Point(577, 95);
			this.Label63.Name = "Label63";
			this.Label63.Size = new System.Drawing.Size(191, 13);
			this.Label63.TabIndex = 149;
			this.Label63.Text = "*frmOption_MeldeSystem_BackGround";
			//
			//Label64
			//
			this.Label64.AutoSize = true;
			this.Label64.Location = new System.Drawing.Point(577, 69);
			this.Label64.Name = "Label64";
			this.Label64.Size = new System.Drawing.Size(191, 13);
			this.Label64.TabIndex = 148;
			this.Label64.Text = "*frmOption_MeldeSystem_BackGround";
			//
			//Label65
			//
			this.Label65.AutoSize = true;
			this.Label65.Location = new System.Drawing.Point(577, 43);
			this.Label65.Name = "Label65";
			this.Label65.Size = new System.Drawing.Size(191, 13);
			this.Label65.TabIndex = 147;
			this.Label65.Text = "*frmOption_MeldeSystem_BackGround";
			//
			//Label66
			//
			this.Label66.AutoSize = true;
			this.Label66.Location = new System.Drawing.Point(577, 17);
			this.Label66.Name = "Label66";
			this.Label66.Size = new System.Drawing.Size(191, 13);
			this.Label66.TabIndex = 146;
			this.Label66.Text = "*frmOption_MeldeSystem_BackGround";
			//
			//btnVg16
			//
			this.btnVg16.BackColor = System.Drawing.Color.Black;
			this.btnVg16.Location = new System.Drawing.Point(537, 89);
			this.btnVg16.Name = "btnVg16";
			this.btnVg16.Size = new System.Drawing.Size(25, 23);
			this.btnVg16.TabIndex = 145;
			this.btnVg16.UseVisualStyleBackColor = false;
			//
			//btnVg15
			//
			this.btnVg15.BackColor = System.Drawing.Color.Black;
			this.btnVg15.Location = new System.Drawing.Point(536, 63);
			this.btnVg15.Name = "btnVg15";
			this.btnVg15.Size = new System.Drawing.Size(26, 20);
			this.btnVg15.TabIndex = 144;
			this.btnVg15.UseVisualStyleBackColor = false;
			//
			//btnVg14
			//
			this.btnVg14.BackColor = System.Drawing.Color.Black;
			this.btnVg14.Location = new System.Drawing.Point(537, 36);
			this.btnVg14.Name = "btnVg14";
			this.btnVg14.Size = new System.Drawing.Size(25, 21);
			this.btnVg14.TabIndex = 143;
			this.btnVg14.UseVisualStyleBackColor = false;
			//
			//btnVg13
			//
			this.btnVg13.BackColor = System.Drawing.Color.Black;
			this.btnVg13.Location = new System.Drawing.Point(536, 10);
			this.btnVg13.Name = "btnVg13";
			this.btnVg13.Size = new System.Drawing.Size(26, 20);
			this.btnVg13.TabIndex = 142;
			this.btnVg13.UseVisualStyleBackColor = false;
			//
			//Label67
			//
			this.Label67.AutoSize = true;
			this.Label67.Location = new System.Drawing.Point(510, 92);
			this.Label67.Name = "Label67";
			this.Label67.Size = new System.Drawing.Size(187, 13);
			this.Label67.TabIndex = 141;
			this.Label67.Text = "*frmOption_MeldeSystem_ForeGround";
			//
			//Label68
			//
			this.Label68.AutoSize = true;
			this.Label68.Location = new System.Drawing.Point(510, 66);
			this.Label68.Name = "Label68";
			this.Label68.Size = new System.Drawing.Size(187, 13);
			this.Label68.TabIndex = 140;
			this.Label68.Text = "*frmOption_MeldeSystem_ForeGround";
			//
			//Label69
			//
			this.Label69.AutoSize = true;
			this.Label69.Location = new System.Drawing.Point(510, 40);
			this.Label69.Name = "Label69";
			this.Label69.Size = new System.Drawing.Size(187, 13);
			this.Label69.TabIndex = 139;
			this.Label69.Text = "*frmOption_MeldeSystem_ForeGround";
			//
			//Label70
			//
			this.Label70.AutoSize = true;
			this.Label70.Location = new System.Drawing.Point(510, 14);
			this.Label70.Name = "Label70";
			this.Label70.Size = new System.Drawing.Size(187, 13);
			this.Label70.TabIndex = 138;
			this.Label70.Text = "*frmOption_MeldeSystem_ForeGround";
			//
			//txtBis16
			//
			this.txtBis16.Location = new System.Drawing.Point(447, 89);
			this.txtBis16.MaxLength = 4;
			this.txtBis16.Name = "txtBis16";
			this.txtBis16.Size = new System.Drawing.Size(48, 20);
			this.txtBis16.TabIndex = 137;
			//
			//txtBis15
			//
			this.txtBis15.Location = new System.Drawing.Point(447, 63);
			this.txtBis15.MaxLength = 4;
			this.txtBis15.Name = "txtBis15";
			this.txtBis15.Size = new System.Drawing.Size(48, 20);
			this.txtBis15.TabIndex = 136;
			//
			//txtBis14
			//
			this.txtBis14.Location = new System.Drawing.Point(447, 37);
			this.txtBis14.MaxLength = 4;
			this.txtBis14.Name = "txtBis14";
			this.txtBis14.Size = new System.Drawing.Size(48, 20);
			this.txtBis14.TabIndex = 135;
			//
			//txtBis13
			//
			this.txtBis13.Location = new System.Drawing.Point(447, 11);
			this.txtBis13.MaxLength = 4;
			this.txtBis13.Name = "txtBis13";
			this.txtBis13.Size = new System.Drawing.Size(48, 20);
			this.txtBis13.TabIndex = 134;
			//
			//Label71
			//
			this.Label71.AutoSize = true;
			this.Label71.Location = new System.Drawing.Point(417, 92);
			this.Label71.Name = "Label71";
			this.Label71.Size = new System.Drawing.Size(154, 13);
			this.Label71.TabIndex = 133;
			this.Label71.Text = "*frmOption_MeldeSystem_lblTo";
			//
			//Label72
			//
			this.Label72.AutoSize = true;
			this.Label72.Location = new System.Drawing.Point(417, 66);
			this.Label72.Name = "Label72";
			this.Label72.Size = new System.Drawing.Size(154, 13);
			this.Label72.TabIndex = 132;
			this.Label72.Text = "*frmOption_MeldeSystem_lblTo";
			//
			//Label73
			//
			this.Label73.AutoSize = true;
			this.Label73.Location = new System.Drawing.Point(417, 40);
			this.Label73.Name = "Label73";
			this.Label73.Size = new System.Drawing.Size(154, 13);
			this.Label73.TabIndex = 131;
			this.Label73.Text = "*frmOption_MeldeSystem_lblTo";
			//
			//Label74
			//
			this.Label74.AutoSize = true;
			this.Label74.Location = new System.Drawing.Point(417, 14);
			this.Label74.Name = "Label74";
			this.Label74.Size = new System.Drawing.Size(154, 13);
			this.Label74.TabIndex = 130;
			this.Label74.Text = "*frmOption_MeldeSystem_lblTo";
			//
			//txtVon16
			//
			this.txtVon16.Location = new System.Drawing.Point(365, 89);
			this.txtVon16.MaxLength = 4;
			this.txtVon16.Name = "txtVon16";
			this.txtVon16.Size = new System.Drawing.Size(48, 20);
			this.txtVon16.TabIndex = 129;
			//
			//txtVon15
			//
			this.txtVon15.Location = new System.Drawing.Point(365, 63);
			this.txtVon15.MaxLength = 4;
			this.txtVon15.Name = "txtVon15";
			this.txtVon15.Size = new System.Drawing.Size(48, 20);
			this.txtVon15.TabIndex = 128;
			//
			//txtVon14
			//
			this.txtVon14.Location = new System.Drawing.Point(365, 37);
			this.txtVon14.MaxLength = 4;
			this.txtVon14.Name = "txtVon14";
			this.txtVon14.Size = new System.Drawing.Size(48, 20);
			this.txtVon14.TabIndex = 127;
			//
			//txtVon13
			//
			this.txtVon13.Location = new System.Drawing.Point(365, 11);
			this.txtVon13.MaxLength = 4;
			this.txtVon13.Name = "txtVon13";
			this.txtVon13.Size = new System.Drawing.Size(48, 20);
			this.txtVon13.TabIndex = 126;
			//
			//Label75
			//
			this.Label75.AutoSize = true;
			this.Label75.Location = new System.Drawing.Point(323, 92);
			this.Label75.Name = "Label75";
			this.Label75.Size = new System.Drawing.Size(164, 13);
			this.Label75.TabIndex = 125;
			this.Label75.Text = "*frmOption_MeldeSystem_lblFrom";
			//
			//Label76
			//
			this.Label76.AutoSize = true;
			this.Label76.Location = new System.Drawing.Point(323, 66);
			this.Label76.Name = "Label76";
			this.Label76.Size = new System.Drawing.Size(164, 13);
			this.Label76.TabIndex = 124;
			this.Label76.Text = "*frmOption_MeldeSystem_lblFrom";
			//
			//Label77
			//
			this.Label77.AutoSize = true;
			this.Label77.Location = new System.Drawing.Point(323, 40);
			this.Label77.Name = "Label77";
			this.Label77.Size = new System.Drawing.Size(164, 13);
			this.Label77.TabIndex = 123;
			this.Label77.Text = "*frmOption_MeldeSystem_lblFrom";
			//
			//Label78
			//
			this.Label78.AutoSize = true;
			this.Label78.Location = new System.Drawing.Point(323, 14);
			this.Label78.Name = "Label78";
			this.Label78.Size = new System.Drawing.Size(164, 13);
			this.Label78.TabIndex = 122;
			this.Label78.Text = "*frmOption_MeldeSystem_lblFrom";
			//
			//txtBez16
			//
			this.txtBez16.Location = new System.Drawing.Point(87, 89);
			this.txtBez16.MaxLength = 30;
			this.txtBez16.Name = "txtBez16";
			this.txtBez16.Size = new System.Drawing.Size(230, 20);
			this.txtBez16.TabIndex = 121;
			//
			//txtBez15
			//
			this.txtBez15.Location = new System.Drawing.Point(87, 63);
			this.txtBez15.MaxLength = 30;
			this.txtBez15.Name = "txtBez15";
			this.txtBez15.Size = new System.Drawing.Size(230, 20);
			this.txtBez15.TabIndex = 120;
			//
			//txtBez14
			//
			this.txtBez14.Location = new System.Drawing.Point(87, 37);
			this.txtBez14.MaxLength = 30;
			this.txtBez14.Name = "txtBez14";
			this.txtBez14.Size = new System.Drawing.Size(230, 20);
			this.txtBez14.TabIndex = 119;
			//
			//txtBez13
			//
			this.txtBez13.Location = new System.Drawing.Point(87, 11);
			this.txtBez13.MaxLength = 30;
			this.txtBez13.Name = "txtBez13";
			this.txtBez13.Size = new System.Drawing.Size(230, 20);
			this.txtBez13.TabIndex = 118;
			//
			//Label79
			//
			this.Label79.AutoSize = true;
			this.Label79.Location = new System.Drawing.Point(9, 92);
			this.Label79.Name = "Label79";
			this.Label79.Size = new System.Drawing.Size(175, 13);
			this.Label79.TabIndex = 117;
			this.Label79.Text = "*frmOption_MeldeSystem_lblArea16";
			//
			//Label80
			//
			this.Label80.AutoSize = true;
			this.Label80.Location = new System.Drawing.Point(9, 66);
			this.Label80.Name = "Label80";
			this.Label80.Size = new System.Drawing.Size(175, 13);
			this.Label80.TabIndex = 116;
			this.Label80.Text = "*frmOption_MeldeSystem_lblArea15";
			//
			//Label81
			//
			this.Label81.AutoSize = true;
			this.Label81.Location = new System.Drawing.Point(9, 40);
			this.Label81.Name = "Label81";
			this.Label81.Size = new System.Drawing.Size(175, 13);
			this.Label81.TabIndex = 115;
			this.Label81.Text = "*frmOption_MeldeSystem_lblArea14";
			//
			//Label82
			//
			this.Label82.AutoSize = true;
			this.Label82.Location = new System.Drawing.Point(9, 14);
			this.Label82.Name = "Label82";
			this.Label82.Size = new System.Drawing.Size(175, 13);
			this.Label82.TabIndex = 114;
			this.Label82.Text = "*frmOption_MeldeSystem_lblArea13";
			//
			//lblAreasCollide
			//
			this.lblAreasCollide.AutoSize = true;
			this.lblAreasCollide.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.lblAreasCollide.ForeColor = System.Drawing.Color.Red;
			this.lblAreasCollide.Location = new System.Drawing.Point(286, 322);
			this.lblAreasCollide.Name = "lblAreasCollide";
			this.lblAreasCollide.Size = new System.Drawing.Size(237, 13);
			this.lblAreasCollide.TabIndex = 90;
			this.lblAreasCollide.Text = "*frmOption_MeldeSystem_lblAreasCollide";
			this.lblAreasCollide.Visible = false;
			//
			//grpAdr
			//
			this.grpAdr.Controls.Add(this.lblMeldeBits);
			this.grpAdr.Controls.Add(this.lblQuitBits);
			this.grpAdr.Controls.Add(this.lblRückAddr);
			this.grpAdr.Controls.Add(this.lblSammelMeldung);
			this.grpAdr.Controls.Add(this.lblSammelAddr);
			this.grpAdr.Controls.Add(this.chkMeldeBits);
			this.grpAdr.Controls.Add(this.chkQuittBits);
			this.grpAdr.Controls.Add(this.chkRückAdr);
			this.grpAdr.Controls.Add(this.chkSammelAdr);
			this.grpAdr.Controls.Add(this.txtMeldeBits);
			this.grpAdr.Controls.Add(this.txtQuittBits);
			this.grpAdr.Controls.Add(this.txtRückAdr);
			this.grpAdr.Controls.Add(this.txtSammelVon);
			this.grpAdr.Controls.Add(this.Label8);
			this.grpAdr.Controls.Add(this.txtSammelBis);
			this.grpAdr.Controls.Add(this.Label9);
			this.grpAdr.Controls.Add(this.lblAnzahl);
			this.grpAdr.Controls.Add(this.chkFernSammel);
			this.grpAdr.Controls.Add(this.txtSammelAdr);
			this.grpAdr.Controls.Add(this.txtFernSammel);
			this.grpAdr.Location = new System.Drawing.Point(12, 142);
			this.grpAdr.Name = "grpAdr";
			this.grpAdr.Size = new System.Drawing.Size(787, 177);
			this.grpAdr.TabIndex = 89;
			this.grpAdr.TabStop = false;
			//
			//lblMeldeBits
			//
			this.lblMeldeBits.AutoSize = true;
			this.lblMeldeBits.Location = new System.Drawing.Point(6, 16);
			this.lblMeldeBits.Name = "lblMeldeBits";
			this.lblMeldeBits.Size = new System.Drawing.Size(187, 13);
			this.lblMeldeBits.TabIndex = 6;
			this.lblMeldeBits.Text = "*frmOption_MeldeSystem_lblMeldeBits";
			//
			//lblQuitBits
			//
			this.lblQuitBits.AutoSize = true;
			this.lblQuitBits.Location = new System.Drawing.Point(6, 45);
			this.lblQuitBits.Name = "lblQuitBits";
			this.lblQuitBits.Size = new System.Drawing.Size(180, 13);
			this.lblQuitBits.TabIndex = 7;
			this.lblQuitBits.Text = "*frmOption_MeldeSystem_lblQuittBits";
			//
			//lblRückAddr
			//
			this.lblRückAddr.AutoSize = true;
			this.lblRückAddr.Location = new System.Drawing.Point(6, 71);
			this.lblRückAddr.Name = "lblRückAddr";
			this.lblRückAddr.Size = new System.Drawing.Size(184, 13);
			this.lblRückAddr.TabIndex = 8;
			this.lblRückAddr.Text = "*frmOption_MeldeSystem_lblRückBits";
			//
			//lblSammelMeldung
			//
			this.lblSammelMeldung.AutoSize = true;
			this.lblSammelMeldung.Location = new System.Drawing.Point(6, 97);
			this.lblSammelMeldung.Name = "lblSammelMeldung";
			this.lblSammelMeldung.Size = new System.Drawing.Size(197, 13);
			this.lblSammelMeldung.TabIndex = 9;
			this.lblSammelMeldung.Text = "*frmOption_MeldeSystem_lblSammelVon";
			//
			//lblSammelAddr
			//
			this.lblSammelAddr.AutoSize = true;
			this.lblSammelAddr.Location = new System.Drawing.Point(6, 123);
			this.lblSammelAddr.Name = "lblSammelAddr";
			this.lblSammelAddr.Size = new System.Drawing.Size(219, 13);
			this.lblSammelAddr.TabIndex = 10;
			this.lblSammelAddr.Text = "*frmOption_MeldeSystem_lblSammelAddrVon";
			//
			//chkMeldeBits
			//
			this.chkMeldeBits.AutoSize = true;
			this.chkMeldeBits.Location = new System.Drawing.Point(188, 16);
			this.chkMeldeBits.Name = "chkMeldeBits";
			this.chkMeldeBits.Size = new System.Drawing.Size(15, 14);
			this.chkMeldeBits.TabIndex = 11;
			this.chkMeldeBits.UseVisualStyleBackColor = true;
			//
			//chkQuittBits
			//
			this.chkQuittBits.AutoSize = true;
			this.chkQuittBits.Location = new System.Drawing.Point(188, 42);
			this.chkQuittBits.Name = "chkQuittBits";
			this.chkQuittBits.Size = new System.Drawing.Size(15, 14);
			this.chkQuittBits.TabIndex = 12;
			this.chkQuittBits.UseVisualStyleBackColor = true;
			//
			//chkRückAdr
			//
			this.chkRückAdr.AutoSize = true;
			this.chkRückAdr.Location = new System.Drawing.Point(188, 68);
			this.chkRückAdr.Name = "chkRückAdr";
			this.chkRückAdr.Size = new System.Drawing.Size(15, 14);
			this.chkRückAdr.TabIndex = 13;
			this.chkRückAdr.UseVisualStyleBackColor = true;
			//
			//chkSammelAdr
			//
			this.chkSammelAdr.AutoSize = true;
			this.chkSammelAdr.Location = new System.Drawing.Point(188, 120);
			this.chkSammelAdr.Name = "chkSammelAdr";
			this.chkSammelAdr.Size = new System.Drawing.Size(15, 14);
			this.chkSammelAdr.TabIndex = 14;
			this.chkSammelAdr.UseVisualStyleBackColor = true;
			//
			//txtMeldeBits
			//
			this.txtMeldeBits.Cursor = System.Windows.Forms.Cursors.Default;
			this.txtMeldeBits.Location = new System.Drawing.Point(216, 13);
			this.txtMeldeBits.Name = "txtMeldeBits";
			this.txtMeldeBits.Size = new System.Drawing.Size(147, 20);
			this.txtMeldeBits.TabIndex = 15;
			this.txtMeldeBits.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			//
			//txtQuittBits
			//
			this.txtQuittBits.Cursor = System.Windows.Forms.Cursors.Default;
			this.txtQuittBits.Location = new System.Drawing.Point(216, 39);
			this.txtQuittBits.Name = "txtQuittBits";
			this.txtQuittBits.Size = new System.Drawing.Size(147, 20);
			this.txtQuittBits.TabIndex = 16;
			this.txtQuittBits.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			//
			//txtRückAdr
			//
			this.txtRückAdr.Cursor = System.Windows.Forms.Cursors.Default;
			this.txtRückAdr.Location = new System.Drawing.Point(216, 65);
			this.txtRückAdr.Name = "txtRückAdr";
			this.txtRückAdr.Size = new System.Drawing.Size(147, 20);
			this.txtRückAdr.TabIndex = 17;
			this.txtRückAdr.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			//
			//txtSammelVon
			//
			this.txtSammelVon.Location = new System.Drawing.Point(216, 91);
			this.txtSammelVon.MaxLength = 4;
			this.txtSammelVon.Name = "txtSammelVon";
			this.txtSammelVon.Size = new System.Drawing.Size(52, 20);
			this.txtSammelVon.TabIndex = 18;
			this.txtSammelVon.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			//
			//Label8
			//
			this.Label8.AutoSize = true;
			this.Label8.Location = new System.Drawing.Point(274, 94);
			this.Label8.Name = "Label8";
			this.Label8.Size = new System.Drawing.Size(154, 13);
			this.Label8.TabIndex = 19;
			this.Label8.Text = "*frmOption_MeldeSystem_lblTo";
			this.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			//
			//txtSammelBis
			//
			this.txtSammelBis.Location = new System.Drawing.Point(311, 91);
			this.txtSammelBis.MaxLength = 4;
			this.txtSammelBis.Name = "txtSammelBis";
			this.txtSammelBis.Size = new System.Drawing.Size(52, 20);
			this.txtSammelBis.TabIndex = 20;
			this.txtSammelBis.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			//
			//Label9
			//
			this.Label9.AutoSize = true;
			this.Label9.Location = new System.Drawing.Point(6, 149);
			this.Label9.Name = "Label9";
			this.Label9.Size = new System.Drawing.Size(199, 13);
			this.Label9.TabIndex = 21;
			this.Label9.Text = "*frmOption_MeldeSystem_lblFernSammel";
			//
			//lblAnzahl
			//
			this.lblAnzahl.AutoSize = true;
			this.lblAnzahl.Location = new System.Drawing.Point(386, 13);
			this.lblAnzahl.Name = "lblAnzahl";
			this.lblAnzahl.Size = new System.Drawing.Size(169, 13);
			this.lblAnzahl.TabIndex = 22;
			this.lblAnzahl.Text = "*frmOption_MeldeSystem_lblCount";
			//
			//chkFernSammel
			//
			this.chkFernSammel.AutoSize = true;
			this.chkFernSammel.Location = new System.Drawing.Point(189, 149);
			this.chkFernSammel.Name = "chkFernSammel";
			this.chkFernSammel.Size = new System.Drawing.Size(15, 14);
			this.chkFernSammel.TabIndex = 25;
			this.chkFernSammel.UseVisualStyleBackColor = true;
			//
			//txtSammelAdr
			//
			this.txtSammelAdr.Cursor = System.Windows.Forms.Cursors.Default;
			this.txtSammelAdr.Location = new System.Drawing.Point(216, 117);
			this.txtSammelAdr.Name = "txtSammelAdr";
			this.txtSammelAdr.Size = new System.Drawing.Size(85, 20);
			this.txtSammelAdr.TabIndex = 23;
			this.txtSammelAdr.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			//
			//txtFernSammel
			//
			this.txtFernSammel.Cursor = System.Windows.Forms.Cursors.Default;
			this.txtFernSammel.Location = new System.Drawing.Point(216, 146);
			this.txtFernSammel.Name = "txtFernSammel";
			this.txtFernSammel.Size = new System.Drawing.Size(85, 20);
			this.txtFernSammel.TabIndex = 24;
			this.txtFernSammel.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			//
			//grpProtokollierung
			//
			this.grpProtokollierung.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
			this.grpProtokollierung.Controls.Add(this.txtMeldeOrdner);
			this.grpProtokollierung.Controls.Add(this.btnMeldeOrdner);
			this.grpProtokollierung.Controls.Add(this.lblMeldeOrdner);
			this.grpProtokollierung.Controls.Add(this.cmbDatabase);
			this.grpProtokollierung.Controls.Add(this.chkDatabase);
			this.grpProtokollierung.Controls.Add(this.lblSprache);
			this.grpProtokollierung.Controls.Add(this.cmbSprache);
			this.grpProtokollierung.Controls.Add(this.chkMGD);
			this.grpProtokollierung.Controls.Add(this.chkASCII);
			this.grpProtokollierung.Controls.Add(this.chkPrinter);
			this.grpProtokollierung.Location = new System.Drawing.Point(11, 8);
			this.grpProtokollierung.Name = "grpProtokollierung";
			this.grpProtokollierung.Size = new System.Drawing.Size(788, 128);
			this.grpProtokollierung.TabIndex = 88;
			this.grpProtokollierung.TabStop = false;
			this.grpProtokollierung.Text = "*frmOption_MeldeSystem_lblProt";
			//
			//txtMeldeOrdner
			//
			this.txtMeldeOrdner.Anchor = (System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right);
			this.txtMeldeOrdner.Location = new System.Drawing.Point(118, 63);
			this.txtMeldeOrdner.MaxLength = 60;
			this.txtMeldeOrdner.Name = "txtMeldeOrdner";
			this.txtMeldeOrdner.Size = new System.Drawing.Size(623, 20);
			this.txtMeldeOrdner.TabIndex = 1;
			//
			//btnMeldeOrdner
			//
			this.btnMeldeOrdner.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right);
			this.btnMeldeOrdner.Location = new System.Drawing.Point(747, 63);
			this.btnMeldeOrdner.Name = "btnMeldeOrdner";
			this.btnMeldeOrdner.Size = new System.Drawing.Size(30, 20);
			this.btnMeldeOrdner.TabIndex = 82;
			this.btnMeldeOrdner.Text = "...";
			this.btnMeldeOrdner.UseVisualStyleBackColor = true;
			//
			//lblMeldeOrdner
			//
			this.lblMeldeOrdner.Location = new System.Drawing.Point(26, 66);
			this.lblMeldeOrdner.Name = "lblMeldeOrdner";
			this.lblMeldeOrdner.Size = new System.Drawing.Size(86, 15);
			this.lblMeldeOrdner.TabIndex = 10;
			this.lblMeldeOrdner.Text = "*frmOption_MeldeSystem_lblMeldeOrdner";
			//
			//cmbDatabase
			//
			this.cmbDatabase.Anchor = (System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right);
			this.cmbDatabase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbDatabase.Enabled = false;
			this.cmbDatabase.FormattingEnabled = true;
			this.cmbDatabase.Location = new System.Drawing.Point(118, 89);
			this.cmbDatabase.Name = "cmbDatabase";
			this.cmbDatabase.Size = new System.Drawing.Size(354, 21);
			this.cmbDatabase.TabIndex = 9;
			//
			//chkDatabase
			//
			this.chkDatabase.Location = new System.Drawing.Point(9, 91);
			this.chkDatabase.Name = "chkDatabase";
			this.chkDatabase.Size = new System.Drawing.Size(103, 17);
			this.chkDatabase.TabIndex = 8;
			this.chkDatabase.Text = "*Channelname_DBConnection";
			this.chkDatabase.UseVisualStyleBackColor = true;
			//
			//lblSprache
			//
			this.lblSprache.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right);
			this.lblSprache.Location = new System.Drawing.Point(568, 19);
			this.lblSprache.Name = "lblSprache";
			this.lblSprache.Size = new System.Drawing.Size(77, 15);
			this.lblSprache.TabIndex = 7;
			this.lblSprache.Text = "*Language";
			this.lblSprache.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			//
			//cmbSprache
			//
			this.cmbSprache.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right);
			this.cmbSprache.DropDownHeight = 300;
			this.cmbSprache.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbSprache.FormattingEnabled = true;
			this.cmbSprache.IntegralHeight = false;
			this.cmbSprache.Location = new System.Drawing.Point(651, 17);
			this.cmbSprache.Name = "cmbSprache";
			this.cmbSprache.Size = new System.Drawing.Size(126, 21);
			this.cmbSprache.TabIndex = 6;
			//
			//chkMGD
			//
			this.chkMGD.Location = new System.Drawing.Point(81, 40);
			this.chkMGD.Name = "chkMGD";
			this.chkMGD.Size = new System.Drawing.Size(65, 17);
			this.chkMGD.TabIndex = 5;
			this.chkMGD.Text = "*frmOption_MeldeSystem_chkMGD";
			this.chkMGD.UseVisualStyleBackColor = true;
			//
			//chkASCII
			//
			this.chkASCII.Location = new System.Drawing.Point(9, 40);
			this.chkASCII.Name = "chkASCII";
			this.chkASCII.Size = new System.Drawing.Size(66, 17);
			this.chkASCII.TabIndex = 3;
			this.chkASCII.Text = "*frmOption_MeldeSystem_chkASCII";
			this.chkASCII.UseVisualStyleBackColor = true;
			//
			//chkPrinter
			//
			this.chkPrinter.Location = new System.Drawing.Point(9, 17);
			this.chkPrinter.Name = "chkPrinter";
			this.chkPrinter.Size = new System.Drawing.Size(70, 17);
			this.chkPrinter.TabIndex = 4;
			this.chkPrinter.Text = "*frmOption_MeldeSystem_chkPrinter";
			this.chkPrinter.UseVisualStyleBackColor = true;
			//
			//btnMeldeTexte
			//
			this.btnMeldeTexte.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
			this.btnMeldeTexte.Location = new System.Drawing.Point(5, 598);
			this.btnMeldeTexte.Name = "btnMeldeTexte";
			this.btnMeldeTexte.Size = new System.Drawing.Size(108, 29);
			this.btnMeldeTexte.TabIndex = 94;
			this.btnMeldeTexte.Text = "*frmOption_MeldeSystem_btnMeldetexte";
			this.btnMeldeTexte.UseVisualStyleBackColor = true;
			//
			//frmOption_MeldeSystem
			//
			this.AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
			this.ClientSize = new System.Drawing.Size(811, 634);
			this.Controls.Add(this.btnMeldeTexte);
			this.Controls.Add(this.Panel1);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.btnOK);
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.KeyPreview = true;
			this.MinimumSize = new System.Drawing.Size(800, 480);
			this.Name = "frmOption_MeldeSystem";
			this.ShowInTaskbar = false;
			this.Text = "*frmOption_MeldeSystem";
			this.Panel1.ResumeLayout(false);
			this.Panel1.PerformLayout();
			this.grpMeld.ResumeLayout(false);
			this.grpMeld.PerformLayout();
			this.tabAreas.ResumeLayout(false);
			this.tabPage1To4.ResumeLayout(false);
			this.tabPage1To4.PerformLayout();
			this.tabPage5To8.ResumeLayout(false);
			this.tabPage5To8.PerformLayout();
			this.tabPage9To12.ResumeLayout(false);
			this.tabPage9To12.PerformLayout();
			this.tabPage13To16.ResumeLayout(false);
			this.tabPage13To16.PerformLayout();
			this.grpAdr.ResumeLayout(false);
			this.grpAdr.PerformLayout();
			this.grpProtokollierung.ResumeLayout(false);
			this.grpProtokollierung.PerformLayout();
			this.ResumeLayout(false);
		}
	}
}
