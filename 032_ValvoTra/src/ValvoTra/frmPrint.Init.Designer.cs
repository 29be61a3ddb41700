using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Printing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace ValvoTra
{
	[DesignerGenerated()]
	public partial class frmPrint : System.Windows.Forms.Form
	{
		#region Windows Form Designer generated code
		[DebuggerStepThrough()]
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmPrint));
			grpPrint = new System.Windows.Forms.GroupBox();
			chkFB = new System.Windows.Forms.CheckBox();
			chkSeitenNummerierung = new System.Windows.Forms.CheckBox();
			chkInhaltsverzeichnis = new System.Windows.Forms.CheckBox();
			chkSymbole = new System.Windows.Forms.CheckBox();
			chkNamelistSorted = new System.Windows.Forms.CheckBox();
			chkScript = new System.Windows.Forms.CheckBox();
			chkNamelist = new System.Windows.Forms.CheckBox();
			btnInvertSelection = new System.Windows.Forms.Button();
			btnDeselectAll = new System.Windows.Forms.Button();
			btnSelectAll = new System.Windows.Forms.Button();
			chkVerwendet = new System.Windows.Forms.CheckBox();
			nudVDFBis = new System.Windows.Forms.NumericUpDown();
			lblVDFBis = new System.Windows.Forms.Label();
			nudVDFVon = new System.Windows.Forms.NumericUpDown();
			lblVDFVon = new System.Windows.Forms.Label();
			chkPV = new System.Windows.Forms.CheckBox();
			chkFeldNr = new System.Windows.Forms.CheckBox();
			nudFeldBis = new System.Windows.Forms.NumericUpDown();
			nudBildBis = new System.Windows.Forms.NumericUpDown();
			lblFeldBis = new System.Windows.Forms.Label();
			lblBildBis = new System.Windows.Forms.Label();
			nudFeldVon = new System.Windows.Forms.NumericUpDown();
			nudBildVon = new System.Windows.Forms.NumericUpDown();
			lblFeldVon = new System.Windows.Forms.Label();
			lblBildVon = new System.Windows.Forms.Label();
			chkHTML = new System.Windows.Forms.CheckBox();
			chkInfotexte = new System.Windows.Forms.CheckBox();
			chkMeldungen = new System.Windows.Forms.CheckBox();
			chkProtokollierung = new System.Windows.Forms.CheckBox();
			chkRezeptur = new System.Windows.Forms.CheckBox();
			chkVDF = new System.Windows.Forms.CheckBox();
			chkKanäle = new System.Windows.Forms.CheckBox();
			chkFeldTexte = new System.Windows.Forms.CheckBox();
			chkFeldEigenschaften = new System.Windows.Forms.CheckBox();
			chkBild = new System.Windows.Forms.CheckBox();
			chkBildverzeichnis = new System.Windows.Forms.CheckBox();
			chkEigenschaften = new System.Windows.Forms.CheckBox();
			btnClose = new System.Windows.Forms.Button();
			btnHelp = new System.Windows.Forms.Button();
			btnPrinterSettings = new System.Windows.Forms.Button();
			btnPrint = new System.Windows.Forms.Button();
			Document = new System.Drawing.Printing.PrintDocument();
			PrintPreviewDialog1 = new System.Windows.Forms.PrintPreviewDialog();
			chkStruktur = new System.Windows.Forms.CheckBox();
			grpPrint.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)nudVDFBis).BeginInit();
			((System.ComponentModel.ISupportInitialize)nudVDFVon).BeginInit();
			((System.ComponentModel.ISupportInitialize)nudFeldBis).BeginInit();
			((System.ComponentModel.ISupportInitialize)nudBildBis).BeginInit();
			((System.ComponentModel.ISupportInitialize)nudFeldVon).BeginInit();
			((System.ComponentModel.ISupportInitialize)nudBildVon).BeginInit();
			SuspendLayout();
			// 
			// grpPrint
			// 
			grpPrint.Controls.Add(chkStruktur);
			grpPrint.Controls.Add(chkFB);
			grpPrint.Controls.Add(chkSeitenNummerierung);
			grpPrint.Controls.Add(chkInhaltsverzeichnis);
			grpPrint.Controls.Add(chkSymbole);
			grpPrint.Controls.Add(chkNamelistSorted);
			grpPrint.Controls.Add(chkScript);
			grpPrint.Controls.Add(chkNamelist);
			grpPrint.Controls.Add(btnInvertSelection);
			grpPrint.Controls.Add(btnDeselectAll);
			grpPrint.Controls.Add(btnSelectAll);
			grpPrint.Controls.Add(chkVerwendet);
			grpPrint.Controls.Add(nudVDFBis);
			grpPrint.Controls.Add(lblVDFBis);
			grpPrint.Controls.Add(nudVDFVon);
			grpPrint.Controls.Add(lblVDFVon);
			grpPrint.Controls.Add(chkPV);
			grpPrint.Controls.Add(chkFeldNr);
			grpPrint.Controls.Add(nudFeldBis);
			grpPrint.Controls.Add(nudBildBis);
			grpPrint.Controls.Add(lblFeldBis);
			grpPrint.Controls.Add(lblBildBis);
			grpPrint.Controls.Add(nudFeldVon);
			grpPrint.Controls.Add(nudBildVon);
			grpPrint.Controls.Add(lblFeldVon);
			grpPrint.Controls.Add(lblBildVon);
			grpPrint.Controls.Add(chkHTML);
			grpPrint.Controls.Add(chkInfotexte);
			grpPrint.Controls.Add(chkMeldungen);
			grpPrint.Controls.Add(chkProtokollierung);
			grpPrint.Controls.Add(chkRezeptur);
			grpPrint.Controls.Add(chkVDF);
			grpPrint.Controls.Add(chkKanäle);
			grpPrint.Controls.Add(chkFeldTexte);
			grpPrint.Controls.Add(chkFeldEigenschaften);
			grpPrint.Controls.Add(chkBild);
			grpPrint.Controls.Add(chkBildverzeichnis);
			grpPrint.Controls.Add(chkEigenschaften);
			grpPrint.Location = new System.Drawing.Point(6, 8);
			grpPrint.Name = "grpPrint";
			grpPrint.Size = new System.Drawing.Size(559, 442);
			grpPrint.TabIndex = 0;
			grpPrint.TabStop = false;
			grpPrint.Text = "*frmPrint_grpPrint";
			// 
			// chkFB
			// 
			chkFB.AutoSize = true;
			chkFB.Location = new System.Drawing.Point(6, 373);
			chkFB.Name = "chkFB";
			chkFB.Size = new System.Drawing.Size(43, 17);
			chkFB.TabIndex = 36;
			chkFB.Text = "*FB";
			chkFB.UseVisualStyleBackColor = true;
			// 
			// chkSeitenNummerierung
			// 
			chkSeitenNummerierung.AutoSize = true;
			chkSeitenNummerierung.Checked = true;
			chkSeitenNummerierung.CheckState = System.Windows.Forms.CheckState.Checked;
			chkSeitenNummerierung.Location = new System.Drawing.Point(290, 29);
			chkSeitenNummerierung.Name = "chkSeitenNummerierung";
			chkSeitenNummerierung.Size = new System.Drawing.Size(187, 17);
			chkSeitenNummerierung.TabIndex = 35;
			chkSeitenNummerierung.Text = "*frmPrint_chkSeitenNummerierung";
			chkSeitenNummerierung.UseVisualStyleBackColor = true;
			// 
			// chkInhaltsverzeichnis
			// 
			chkInhaltsverzeichnis.AutoSize = true;
			chkInhaltsverzeichnis.Checked = true;
			chkInhaltsverzeichnis.CheckState = System.Windows.Forms.CheckState.Checked;
			chkInhaltsverzeichnis.Location = new System.Drawing.Point(6, 29);
			chkInhaltsverzeichnis.Name = "chkInhaltsverzeichnis";
			chkInhaltsverzeichnis.Size = new System.Drawing.Size(173, 17);
			chkInhaltsverzeichnis.TabIndex = 34;
			chkInhaltsverzeichnis.Text = "*frmPrint_chkInhaltsverzeichnis";
			chkInhaltsverzeichnis.UseVisualStyleBackColor = true;
			// 
			// chkSymbole
			// 
			chkSymbole.AutoSize = true;
			chkSymbole.Location = new System.Drawing.Point(7, 396);
			chkSymbole.Name = "chkSymbole";
			chkSymbole.Size = new System.Drawing.Size(129, 17);
			chkSymbole.TabIndex = 33;
			chkSymbole.Text = "*frmPrint_chkSymbole";
			chkSymbole.UseVisualStyleBackColor = true;
			chkSymbole.Visible = false;
			// 
			// chkNamelistSorted
			// 
			chkNamelistSorted.AutoSize = true;
			chkNamelistSorted.Location = new System.Drawing.Point(148, 212);
			chkNamelistSorted.Name = "chkNamelistSorted";
			chkNamelistSorted.Size = new System.Drawing.Size(164, 17);
			chkNamelistSorted.TabIndex = 32;
			chkNamelistSorted.Text = "*frmPrint_chkNameListSorted";
			chkNamelistSorted.UseVisualStyleBackColor = true;
			// 
			// chkScript
			// 
			chkScript.AutoSize = true;
			chkScript.Location = new System.Drawing.Point(6, 350);
			chkScript.Name = "chkScript";
			chkScript.Size = new System.Drawing.Size(116, 17);
			chkScript.TabIndex = 31;
			chkScript.Text = "*frmPrint_chkScript";
			chkScript.UseVisualStyleBackColor = true;
			// 
			// chkNamelist
			// 
			chkNamelist.AutoSize = true;
			chkNamelist.Location = new System.Drawing.Point(6, 212);
			chkNamelist.Name = "chkNamelist";
			chkNamelist.Size = new System.Drawing.Size(133, 17);
			chkNamelist.TabIndex = 30;
			chkNamelist.Text = "*frmPrint_chkNameList";
			chkNamelist.UseVisualStyleBackColor = true;
			// 
			// btnInvertSelection
			// 
			btnInvertSelection.Location = new System.Drawing.Point(429, 403);
			btnInvertSelection.Name = "btnInvertSelection";
			btnInvertSelection.Size = new System.Drawing.Size(118, 25);
			btnInvertSelection.TabIndex = 29;
			btnInvertSelection.Text = "*frmPrint_btnInvertSelection";
			btnInvertSelection.UseVisualStyleBackColor = true;
			// 
			// btnDeselectAll
			// 
			btnDeselectAll.Location = new System.Drawing.Point(305, 403);
			btnDeselectAll.Name = "btnDeselectAll";
			btnDeselectAll.Size = new System.Drawing.Size(118, 25);
			btnDeselectAll.TabIndex = 28;
			btnDeselectAll.Text = "*frmPrint_btnDeselectAll";
			btnDeselectAll.UseVisualStyleBackColor = true;
			// 
			// btnSelectAll
			// 
			btnSelectAll.Location = new System.Drawing.Point(181, 403);
			btnSelectAll.Name = "btnSelectAll";
			btnSelectAll.Size = new System.Drawing.Size(118, 25);
			btnSelectAll.TabIndex = 27;
			btnSelectAll.Text = "*frmPrint_btnSelectAll";
			btnSelectAll.UseVisualStyleBackColor = true;
			// 
			// chkVerwendet
			// 
			chkVerwendet.AutoSize = true;
			chkVerwendet.Location = new System.Drawing.Point(422, 192);
			chkVerwendet.Name = "chkVerwendet";
			chkVerwendet.Size = new System.Drawing.Size(157, 17);
			chkVerwendet.TabIndex = 26;
			chkVerwendet.Text = "*frmPrint_chkNurVerwendet";
			chkVerwendet.UseVisualStyleBackColor = true;
			// 
			// nudVDFBis
			// 
			nudVDFBis.Location = new System.Drawing.Point(354, 189);
			nudVDFBis.Maximum = new decimal(new int[] { 255, 0, 0, 0 });
			nudVDFBis.Name = "nudVDFBis";
			nudVDFBis.Size = new System.Drawing.Size(62, 20);
			nudVDFBis.TabIndex = 25;
			// 
			// lblVDFBis
			// 
			lblVDFBis.AutoSize = true;
			lblVDFBis.Location = new System.Drawing.Point(287, 191);
			lblVDFBis.Name = "lblVDFBis";
			lblVDFBis.Size = new System.Drawing.Size(111, 13);
			lblVDFBis.TabIndex = 24;
			lblVDFBis.Text = "*frmPrint_lblBisGruppe";
			// 
			// nudVDFVon
			// 
			nudVDFVon.Location = new System.Drawing.Point(219, 189);
			nudVDFVon.Maximum = new decimal(new int[] { 255, 0, 0, 0 });
			nudVDFVon.Name = "nudVDFVon";
			nudVDFVon.Size = new System.Drawing.Size(62, 20);
			nudVDFVon.TabIndex = 23;
			// 
			// lblVDFVon
			// 
			lblVDFVon.AutoSize = true;
			lblVDFVon.Location = new System.Drawing.Point(147, 191);
			lblVDFVon.Name = "lblVDFVon";
			lblVDFVon.Size = new System.Drawing.Size(116, 13);
			lblVDFVon.TabIndex = 22;
			lblVDFVon.Text = "*frmPrint_lblVonGruppe";
			// 
			// chkPV
			// 
			chkPV.AutoSize = true;
			chkPV.Location = new System.Drawing.Point(422, 125);
			chkPV.Name = "chkPV";
			chkPV.Size = new System.Drawing.Size(103, 17);
			chkPV.TabIndex = 21;
			chkPV.Text = "*frmPrint_chkPV";
			chkPV.UseVisualStyleBackColor = true;
			// 
			// chkFeldNr
			// 
			chkFeldNr.AutoSize = true;
			chkFeldNr.Location = new System.Drawing.Point(422, 103);
			chkFeldNr.Name = "chkFeldNr";
			chkFeldNr.Size = new System.Drawing.Size(148, 17);
			chkFeldNr.TabIndex = 20;
			chkFeldNr.Text = "*frmPrint_chkFeldNummer";
			chkFeldNr.UseVisualStyleBackColor = true;
			// 
			// nudFeldBis
			// 
			nudFeldBis.Location = new System.Drawing.Point(354, 123);
			nudFeldBis.Maximum = new decimal(new int[] { 9999, 0, 0, 0 });
			nudFeldBis.Minimum = new decimal(new int[] { 1, 0, 0, 0 });
			nudFeldBis.Name = "nudFeldBis";
			nudFeldBis.Size = new System.Drawing.Size(62, 20);
			nudFeldBis.TabIndex = 19;
			nudFeldBis.Value = new decimal(new int[] { 1, 0, 0, 0 });
			// 
			// nudBildBis
			// 
			nudBildBis.Location = new System.Drawing.Point(354, 100);
			nudBildBis.Maximum = new decimal(new int[] { 9999, 0, 0, 0 });
			nudBildBis.Name = "nudBildBis";
			nudBildBis.Size = new System.Drawing.Size(62, 20);
			nudBildBis.TabIndex = 18;
			// 
			// lblFeldBis
			// 
			lblFeldBis.AutoSize = true;
			lblFeldBis.Location = new System.Drawing.Point(287, 125);
			lblFeldBis.Name = "lblFeldBis";
			lblFeldBis.Size = new System.Drawing.Size(93, 13);
			lblFeldBis.TabIndex = 17;
			lblFeldBis.Text = "*frmPrint_lblBisBild";
			// 
			// lblBildBis
			// 
			lblBildBis.AutoSize = true;
			lblBildBis.Location = new System.Drawing.Point(287, 102);
			lblBildBis.Name = "lblBildBis";
			lblBildBis.Size = new System.Drawing.Size(93, 13);
			lblBildBis.TabIndex = 16;
			lblBildBis.Text = "*frmPrint_lblBisBild";
			// 
			// nudFeldVon
			// 
			nudFeldVon.Location = new System.Drawing.Point(219, 123);
			nudFeldVon.Maximum = new decimal(new int[] { 9999, 0, 0, 0 });
			nudFeldVon.Minimum = new decimal(new int[] { 1, 0, 0, 0 });
			nudFeldVon.Name = "nudFeldVon";
			nudFeldVon.Size = new System.Drawing.Size(62, 20);
			nudFeldVon.TabIndex = 15;
			nudFeldVon.Value = new decimal(new int[] { 1, 0, 0, 0 });
			// 
			// nudBildVon
			// 
			nudBildVon.Location = new System.Drawing.Point(219, 100);
			nudBildVon.Maximum = new decimal(new int[] { 9999, 0, 0, 0 });
			nudBildVon.Name = "nudBildVon";
			nudBildVon.Size = new System.Drawing.Size(62, 20);
			nudBildVon.TabIndex = 14;
			// 
			// lblFeldVon
			// 
			lblFeldVon.AutoSize = true;
			lblFeldVon.Location = new System.Drawing.Point(165, 125);
			lblFeldVon.Name = "lblFeldVon";
			lblFeldVon.Size = new System.Drawing.Size(98, 13);
			lblFeldVon.TabIndex = 13;
			lblFeldVon.Text = "*frmPrint_lblVonBild";
			// 
			// lblBildVon
			// 
			lblBildVon.AutoSize = true;
			lblBildVon.Location = new System.Drawing.Point(165, 102);
			lblBildVon.Name = "lblBildVon";
			lblBildVon.Size = new System.Drawing.Size(98, 13);
			lblBildVon.TabIndex = 12;
			lblBildVon.Text = "*frmPrint_lblVonBild";
			// 
			// chkHTML
			// 
			chkHTML.AutoSize = true;
			chkHTML.Location = new System.Drawing.Point(6, 327);
			chkHTML.Name = "chkHTML";
			chkHTML.Size = new System.Drawing.Size(119, 17);
			chkHTML.TabIndex = 11;
			chkHTML.Text = "*frmPrint_chkHTML";
			chkHTML.UseVisualStyleBackColor = true;
			// 
			// chkInfotexte
			// 
			chkInfotexte.AutoSize = true;
			chkInfotexte.Location = new System.Drawing.Point(6, 304);
			chkInfotexte.Name = "chkInfotexte";
			chkInfotexte.Size = new System.Drawing.Size(130, 17);
			chkInfotexte.TabIndex = 10;
			chkInfotexte.Text = "*frmPrint_chkInfotexte";
			chkInfotexte.UseVisualStyleBackColor = true;
			// 
			// chkMeldungen
			// 
			chkMeldungen.AutoSize = true;
			chkMeldungen.Location = new System.Drawing.Point(6, 281);
			chkMeldungen.Name = "chkMeldungen";
			chkMeldungen.Size = new System.Drawing.Size(142, 17);
			chkMeldungen.TabIndex = 9;
			chkMeldungen.Text = "*frmPrint_chkMeldungen";
			chkMeldungen.UseVisualStyleBackColor = true;
			// 
			// chkProtokollierung
			// 
			chkProtokollierung.AutoSize = true;
			chkProtokollierung.Location = new System.Drawing.Point(6, 258);
			chkProtokollierung.Name = "chkProtokollierung";
			chkProtokollierung.Size = new System.Drawing.Size(159, 17);
			chkProtokollierung.TabIndex = 8;
			chkProtokollierung.Text = "*frmPrint_chkProtokollierung";
			chkProtokollierung.UseVisualStyleBackColor = true;
			// 
			// chkRezeptur
			// 
			chkRezeptur.AutoSize = true;
			chkRezeptur.Location = new System.Drawing.Point(6, 235);
			chkRezeptur.Name = "chkRezeptur";
			chkRezeptur.Size = new System.Drawing.Size(132, 17);
			chkRezeptur.TabIndex = 7;
			chkRezeptur.Text = "*frmPrint_chkRezeptur";
			chkRezeptur.UseVisualStyleBackColor = true;
			// 
			// chkVDF
			// 
			chkVDF.AutoSize = true;
			chkVDF.Location = new System.Drawing.Point(6, 190);
			chkVDF.Name = "chkVDF";
			chkVDF.Size = new System.Drawing.Size(110, 17);
			chkVDF.TabIndex = 6;
			chkVDF.Text = "*frmPrint_chkVDF";
			chkVDF.UseVisualStyleBackColor = true;
			// 
			// chkKanäle
			// 
			chkKanäle.AutoSize = true;
			chkKanäle.Location = new System.Drawing.Point(6, 167);
			chkKanäle.Name = "chkKanäle";
			chkKanäle.Size = new System.Drawing.Size(122, 17);
			chkKanäle.TabIndex = 5;
			chkKanäle.Text = "*frmPrint_chkKanäle";
			chkKanäle.UseVisualStyleBackColor = true;
			// 
			// chkFeldTexte
			// 
			chkFeldTexte.AutoSize = true;
			chkFeldTexte.Location = new System.Drawing.Point(6, 144);
			chkFeldTexte.Name = "chkFeldTexte";
			chkFeldTexte.Size = new System.Drawing.Size(136, 17);
			chkFeldTexte.TabIndex = 4;
			chkFeldTexte.Text = "*frmPrint_chkFeldTexte";
			chkFeldTexte.UseVisualStyleBackColor = true;
			// 
			// chkFeldEigenschaften
			// 
			chkFeldEigenschaften.AutoSize = true;
			chkFeldEigenschaften.Location = new System.Drawing.Point(6, 121);
			chkFeldEigenschaften.Name = "chkFeldEigenschaften";
			chkFeldEigenschaften.Size = new System.Drawing.Size(177, 17);
			chkFeldEigenschaften.TabIndex = 3;
			chkFeldEigenschaften.Text = "*frmPrint_chkFeldEigenschaften";
			chkFeldEigenschaften.UseVisualStyleBackColor = true;
			// 
			// chkBild
			// 
			chkBild.AutoSize = true;
			chkBild.Location = new System.Drawing.Point(6, 98);
			chkBild.Name = "chkBild";
			chkBild.Size = new System.Drawing.Size(106, 17);
			chkBild.TabIndex = 2;
			chkBild.Text = "*frmPrint_chkBild";
			chkBild.UseVisualStyleBackColor = true;
			// 
			// chkBildverzeichnis
			// 
			chkBildverzeichnis.AutoSize = true;
			chkBildverzeichnis.Location = new System.Drawing.Point(6, 75);
			chkBildverzeichnis.Name = "chkBildverzeichnis";
			chkBildverzeichnis.Size = new System.Drawing.Size(159, 17);
			chkBildverzeichnis.TabIndex = 1;
			chkBildverzeichnis.Text = "*frmPrint_chkBildverzeichnis";
			chkBildverzeichnis.UseVisualStyleBackColor = true;
			// 
			// chkEigenschaften
			// 
			chkEigenschaften.AutoSize = true;
			chkEigenschaften.Checked = true;
			chkEigenschaften.CheckState = System.Windows.Forms.CheckState.Checked;
			chkEigenschaften.Location = new System.Drawing.Point(6, 52);
			chkEigenschaften.Name = "chkEigenschaften";
			chkEigenschaften.Size = new System.Drawing.Size(157, 17);
			chkEigenschaften.TabIndex = 0;
			chkEigenschaften.Text = "*frmPrint_chkEigenschaften";
			chkEigenschaften.UseVisualStyleBackColor = true;
			// 
			// btnClose
			// 
			btnClose.Location = new System.Drawing.Point(571, 330);
			btnClose.Name = "btnClose";
			btnClose.Size = new System.Drawing.Size(108, 29);
			btnClose.TabIndex = 28;
			btnClose.Text = "*btnClose";
			btnClose.UseVisualStyleBackColor = true;
			// 
			// btnHelp
			// 
			btnHelp.Location = new System.Drawing.Point(571, 299);
			btnHelp.Name = "btnHelp";
			btnHelp.Size = new System.Drawing.Size(108, 29);
			btnHelp.TabIndex = 29;
			btnHelp.Text = "*frmPrint_btnHelp";
			btnHelp.UseVisualStyleBackColor = true;
			// 
			// btnPrinterSettings
			// 
			btnPrinterSettings.Location = new System.Drawing.Point(571, 268);
			btnPrinterSettings.Name = "btnPrinterSettings";
			btnPrinterSettings.Size = new System.Drawing.Size(108, 29);
			btnPrinterSettings.TabIndex = 30;
			btnPrinterSettings.Text = "*frmPrint_btnPrinterSettings";
			btnPrinterSettings.UseVisualStyleBackColor = true;
			// 
			// btnPrint
			// 
			btnPrint.Location = new System.Drawing.Point(571, 237);
			btnPrint.Name = "btnPrint";
			btnPrint.Size = new System.Drawing.Size(108, 29);
			btnPrint.TabIndex = 31;
			btnPrint.Text = "*btnPrint";
			btnPrint.UseVisualStyleBackColor = true;
			// 
			// PrintPreviewDialog1
			// 
			PrintPreviewDialog1.AutoScrollMargin = new System.Drawing.Size(0, 0);
			PrintPreviewDialog1.AutoScrollMinSize = new System.Drawing.Size(0, 0);
			PrintPreviewDialog1.ClientSize = new System.Drawing.Size(400, 300);
			PrintPreviewDialog1.Enabled = true;
			PrintPreviewDialog1.Icon = (System.Drawing.Icon)resources.GetObject("PrintPreviewDialog1.Icon");
			PrintPreviewDialog1.Name = "PrintPreviewDialog1";
			PrintPreviewDialog1.Visible = false;
			// 
			// chkStruktur
			// 
			chkStruktur.AutoSize = true;
			chkStruktur.Location = new System.Drawing.Point(7, 416);
			chkStruktur.Name = "chkStruktur";
			chkStruktur.Size = new System.Drawing.Size(70, 17);
			chkStruktur.TabIndex = 37;
			chkStruktur.Text = "*treeview";
			chkStruktur.UseVisualStyleBackColor = true;
			// 
			// frmPrint
			// 
			AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			BackColor = System.Drawing.Color.FromArgb(0xde, 0xde, 0xde);
			ClientSize = new System.Drawing.Size(685, 453);
			Controls.Add(btnPrint);
			Controls.Add(btnPrinterSettings);
			Controls.Add(btnHelp);
			Controls.Add(btnClose);
			Controls.Add(grpPrint);
			FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			KeyPreview = true;
			Name = "frmPrint";
			ShowIcon = false;
			ShowInTaskbar = false;
			Text = "Drucken";
			grpPrint.ResumeLayout(false);
			grpPrint.PerformLayout();
			((System.ComponentModel.ISupportInitialize)nudVDFBis).EndInit();
			((System.ComponentModel.ISupportInitialize)nudVDFVon).EndInit();
			((System.ComponentModel.ISupportInitialize)nudFeldBis).EndInit();
			((System.ComponentModel.ISupportInitialize)nudBildBis).EndInit();
			((System.ComponentModel.ISupportInitialize)nudFeldVon).EndInit();
			((System.ComponentModel.ISupportInitialize)nudBildVon).EndInit();
			ResumeLayout(false);
		}
		#endregion
	}
}
