namespace ValvoTra
{
	public partial class CustomColorDialog : System.Windows.Forms.Form
	{
		private void InitializeComponent()
		{
			this.btnCancel = new System.Windows.Forms.Button();
			this.btnOK = new System.Windows.Forms.Button();
			this.pnlCol22 = new System.Windows.Forms.Panel();
			this.pnlCol11 = new System.Windows.Forms.Panel();
			this.pnlCol21 = new System.Windows.Forms.Panel();
			this.pnlCol10 = new System.Windows.Forms.Panel();
			this.pnlCol20 = new System.Windows.Forms.Panel();
			this.pnlCol9 = new System.Windows.Forms.Panel();
			this.pnlCol19 = new System.Windows.Forms.Panel();
			this.pnlCol8 = new System.Windows.Forms.Panel();
			this.pnlCol18 = new System.Windows.Forms.Panel();
			this.pnlCol7 = new System.Windows.Forms.Panel();
			this.pnlCol17 = new System.Windows.Forms.Panel();
			this.pnlCol6 = new System.Windows.Forms.Panel();
			this.pnlCol16 = new System.Windows.Forms.Panel();
			this.pnlCol5 = new System.Windows.Forms.Panel();
			this.pnlCol15 = new System.Windows.Forms.Panel();
			this.pnlCol4 = new System.Windows.Forms.Panel();
			this.pnlCol14 = new System.Windows.Forms.Panel();
			this.pnlCol3 = new System.Windows.Forms.Panel();
			this.pnlCol13 = new System.Windows.Forms.Panel();
			this.pnlCol2 = new System.Windows.Forms.Panel();
			this.pnlCol12 = new System.Windows.Forms.Panel();
			this.pnlCol1 = new System.Windows.Forms.Panel();
			this.lblV = new System.Windows.Forms.Label();
			this.lblS = new System.Windows.Forms.Label();
			this.lblH = new System.Windows.Forms.Label();
			this.lblHSV = new System.Windows.Forms.Label();
			this.pnlH = new System.Windows.Forms.Panel();
			this.pnlS = new System.Windows.Forms.Panel();
			this.pnlV = new System.Windows.Forms.Panel();
			this.nudH = new System.Windows.Forms.NumericUpDown();
			this.nudV = new System.Windows.Forms.NumericUpDown();
			this.nudS = new System.Windows.Forms.NumericUpDown();
			this.lblB = new System.Windows.Forms.Label();
			this.lblG = new System.Windows.Forms.Label();
			this.lblR = new System.Windows.Forms.Label();
			this.lblA = new System.Windows.Forms.Label();
			this.lblRGB = new System.Windows.Forms.Label();
			this.lblAlpha = new System.Windows.Forms.Label();
			this.pnlR = new System.Windows.Forms.Panel();
			this.pnlG = new System.Windows.Forms.Panel();
			this.pnlA = new System.Windows.Forms.Panel();
			this.pnlB = new System.Windows.Forms.Panel();
			this.nudA = new System.Windows.Forms.NumericUpDown();
			this.nudR = new System.Windows.Forms.NumericUpDown();
			this.nudB = new System.Windows.Forms.NumericUpDown();
			this.nudG = new System.Windows.Forms.NumericUpDown();
			this.pnlSelectedColor = new System.Windows.Forms.Panel();
			this.pnlColorCircle = new System.Windows.Forms.Panel();
			this.pnlPalette = new System.Windows.Forms.Panel();
			this.btnDefaultPalette = new System.Windows.Forms.Button();
			this.btnImportPalette = new System.Windows.Forms.Button();
			this.btnExportPalette = new System.Windows.Forms.Button();
			this.cmbSysColors = new System.Windows.Forms.ComboBox();
			this.lblPalette = new System.Windows.Forms.Label();
			this.btnEyeDropper = new System.Windows.Forms.Button();
			((System.ComponentModel.ISupportInitialize)this.nudH).BeginInit();
			((System.ComponentModel.ISupportInitialize)this.nudV).BeginInit();
			((System.ComponentModel.ISupportInitialize)this.nudS).BeginInit();
			((System.ComponentModel.ISupportInitialize)this.nudA).BeginInit();
			((System.ComponentModel.ISupportInitialize)this.nudR).BeginInit();
			((System.ComponentModel.ISupportInitialize)this.nudB).BeginInit();
			((System.ComponentModel.ISupportInitialize)this.nudG).BeginInit();
			this.pnlPalette.SuspendLayout();
			this.SuspendLayout();
			//
			//btnCancel
			//


			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.Image = global::ValvoTra.My.Resources.Resources._24_em_cross;
			this.btnCancel.Location = new System.Drawing.Point(273, 268);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new System.Drawing.Size(108, 29);
			this.btnCancel.TabIndex = 62;
			this.btnCancel.Text = "*btnCancel";
			this.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
			this.btnCancel.UseVisualStyleBackColor = true;
			//
			//btnOK
			//


			this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.btnOK.Image = global::ValvoTra.My.Resources.Resources.btnOK_24;
			this.btnOK.Location = new System.Drawing.Point(159, 268);
			this.btnOK.Name = "btnOK";
			this.btnOK.Size = new System.Drawing.Size(108, 29);
			this.btnOK.TabIndex = 61;
			this.btnOK.Text = "*btnOK";
			this.btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
			this.btnOK.UseVisualStyleBackColor = true;
			//
			//pnlCol22
			//


			this.pnlCol22.Location = new System.Drawing.Point(155, 17);
			this.pnlCol22.Name = "pnlCol22";
			this.pnlCol22.Size = new System.Drawing.Size(15, 15);
			this.pnlCol22.TabIndex = 12;
			//
			//pnlCol11
			//


			this.pnlCol11.Location = new System.Drawing.Point(155, 2);
			this.pnlCol11.Name = "pnlCol11";
			this.pnlCol11.Size = new System.Drawing.Size(15, 15);
			this.pnlCol11.TabIndex = 1;
			//
			//pnlCol21
			//


			this.pnlCol21.Location = new System.Drawing.Point(140, 17);
			this.pnlCol21.Name = "pnlCol21";
			this.pnlCol21.Size = new System.Drawing.Size(15, 15);
			this.pnlCol21.TabIndex = 19;
			//
			//pnlCol10
			//


			this.pnlCol10.Location = new System.Drawing.Point(140, 2);
			this.pnlCol10.Name = "pnlCol10";
			this.pnlCol10.Size = new System.Drawing.Size(15, 15);
			this.pnlCol10.TabIndex = 8;
			//
			//pnlCol20
			//


			this.pnlCol20.Location = new System.Drawing.Point(125, 17);
			this.pnlCol20.Name = "pnlCol20";
			this.pnlCol20.Size = new System.Drawing.Size(15, 15);
			this.pnlCol20.TabIndex = 18;
			//
			//pnlCol9
			//


			this.pnlCol9.Location = new System.Drawing.Point(125, 2);
			this.pnlCol9.Name = "pnlCol9";
			this.pnlCol9.Size = new System.Drawing.Size(15, 15);
			this.pnlCol9.TabIndex = 7;
			//
			//pnlCol19
			//


			this.pnlCol19.Location = new System.Drawing.Point(110, 17);
			this.pnlCol19.Name = "pnlCol19";
			this.pnlCol19.Size = new System.Drawing.Size(15, 15);
			this.pnlCol19.TabIndex = 17;
			//
			//pnlCol8
			//


			this.pnlCol8.Location = new System.Drawing.Point(110, 2);
			this.pnlCol8.Name = "pnlCol8";
			this.pnlCol8.Size = new System.Drawing.Size(15, 15);
			this.pnlCol8.TabIndex = 6;
			//
			//pnlCol18
			//


			this.pnlCol18.Location = new System.Drawing.Point(95, 17);
			this.pnlCol18.Name = "pnlCol18";
			this.pnlCol18.Size = new System.Drawing.Size(15, 15);
			this.pnlCol18.TabIndex = 16;
			//
			//pnlCol7
			//


			this.pnlCol7.Location = new System.Drawing.Point(95, 2);
			this.pnlCol7.Name = "pnlCol7";
			this.pnlCol7.Size = new System.Drawing.Size(15, 15);
			this.pnlCol7.TabIndex = 5;
			//
			//pnlCol17
			//


			this.pnlCol17.Location = new System.Drawing.Point(80, 17);
			this.pnlCol17.Name = "pnlCol17";
			this.pnlCol17.Size = new System.Drawing.Size(15, 15);
			this.pnlCol17.TabIndex = 10;
			//
			//pnlCol6
			//


			this.pnlCol6.Location = new System.Drawing.Point(80, 2);
			this.pnlCol6.Name = "pnlCol6";
			this.pnlCol6.Size = new System.Drawing.Size(15, 15);
			this.pnlCol6.TabIndex = 1;
			//
			//pnlCol16
			//


			this.pnlCol16.Location = new System.Drawing.Point(65, 17);
			this.pnlCol16.Name = "pnlCol16";
			this.pnlCol16.Size = new System.Drawing.Size(15, 15);
			this.pnlCol16.TabIndex = 15;
			//
			//pnlCol5
			//


			this.pnlCol5.Location = new System.Drawing.Point(65, 2);
			this.pnlCol5.Name = "pnlCol5";
			this.pnlCol5.Size = new System.Drawing.Size(15, 15);
			this.pnlCol5.TabIndex = 4;
			//
			//pnlCol15
			//


			this.pnlCol15.Location = new System.Drawing.Point(50, 17);
			this.pnlCol15.Name = "pnlCol15";
			this.pnlCol15.Size = new System.Drawing.Size(15, 15);
			this.pnlCol15.TabIndex = 14;
			//
			//pnlCol4
			//


			this.pnlCol4.Location = new System.Drawing.Point(50, 2);
			this.pnlCol4.Name = "pnlCol4";
			this.pnlCol4.Size = new System.Drawing.Size(15, 15);
			this.pnlCol4.TabIndex = 3;
			//
			//pnlCol14
			//


			this.pnlCol14.Location = new System.Drawing.Point(35, 17);
			this.pnlCol14.Name = "pnlCol14";
			this.pnlCol14.Size = new System.Drawing.Size(15, 15);
			this.pnlCol14.TabIndex = 13;
			//
			//pnlCol3
			//


			this.pnlCol3.Location = new System.Drawing.Point(35, 2);
			this.pnlCol3.Name = "pnlCol3";
			this.pnlCol3.Size = new System.Drawing.Size(15, 15);
			this.pnlCol3.TabIndex = 2;
			//
			//pnlCol13
			//


			this.pnlCol13.Location = new System.Drawing.Point(20, 17);
			this.pnlCol13.Name = "pnlCol13";
			this.pnlCol13.Size = new System.Drawing.Size(15, 15);
			this.pnlCol13.TabIndex = 11;
			//
			//pnlCol2
			//


			this.pnlCol2.Location = new System.Drawing.Point(20, 2);
			this.pnlCol2.Name = "pnlCol2";
			this.pnlCol2.Size = new System.Drawing.Size(15, 15);
			this.pnlCol2.TabIndex = 1;
			//
			//pnlCol12
			//


			this.pnlCol12.Location = new System.Drawing.Point(5, 17);
			this.pnlCol12.Name = "pnlCol12";
			this.pnlCol12.Size = new System.Drawing.Size(15, 15);
			this.pnlCol12.TabIndex = 9;
			//
			//pnlCol1
			//


			this.pnlCol1.Location = new System.Drawing.Point(5, 2);
			this.pnlCol1.Name = "pnlCol1";
			this.pnlCol1.Size = new System.Drawing.Size(15, 15);
			this.pnlCol1.TabIndex = 0;
			//
			//lblV
			//


			this.lblV.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblV.Location = new System.Drawing.Point(208, 235);
			this.lblV.Name = "lblV";
			this.lblV.Size = new System.Drawing.Size(23, 20);
			this.lblV.TabIndex = 59;
			this.lblV.Text = "V:";
			this.lblV.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			//
			//lblS
			//


			this.lblS.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblS.Location = new System.Drawing.Point(208, 209);
			this.lblS.Name = "lblS";
			this.lblS.Size = new System.Drawing.Size(23, 20);
			this.lblS.TabIndex = 58;
			this.lblS.Text = "S:";
			this.lblS.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			//
			//lblH
			//


			this.lblH.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
			this.lblH.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblH.Location = new System.Drawing.Point(208, 183);
			this.lblH.Name = "lblH";
			this.lblH.Size = new System.Drawing.Size(23, 20);
			this.lblH.TabIndex = 57;
			this.lblH.Text = "H:";
			this.lblH.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			//
			//lblHSV
			//


			this.lblHSV.AutoSize = true;
			this.lblHSV.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, (byte)0);
			this.lblHSV.Location = new System.Drawing.Point(208, 167);
			this.lblHSV.Name = "lblHSV";
			this.lblHSV.Size = new System.Drawing.Size(33, 13);
			this.lblHSV.TabIndex = 56;
			this.lblHSV.Text = "*HSV";
			//
			//pnlH
			//


			this.pnlH.Location = new System.Drawing.Point(235, 189);
			this.pnlH.Name = "pnlH";
			this.pnlH.Size = new System.Drawing.Size(100, 11);
			this.pnlH.TabIndex = 51;
			//
			//pnlS
			//


			this.pnlS.Location = new System.Drawing.Point(235, 214);
			this.pnlS.Name = "pnlS";
			this.pnlS.Size = new System.Drawing.Size(100, 11);
			this.pnlS.TabIndex = 50;
			//
			//pnlV
			//


			this.pnlV.Location = new System.Drawing.Point(235, 239);
			this.pnlV.Name = "pnlV";
			this.pnlV.Size = new System.Drawing.Size(100, 11);
			this.pnlV.TabIndex = 52;
			//
			//nudH
			//


			this.nudH.ForeColor = System.Drawing.SystemColors.WindowText;
			this.nudH.Location = new System.Drawing.Point(337, 183);
			this.nudH.Maximum = new decimal(new int[] {
				        359,
				        0,
				        0,
				        0
			});
			this.nudH.Name = "nudH";
			this.nudH.Size = new System.Drawing.Size(44, 20);
			this.nudH.TabIndex = 53;
			this.nudH.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			//
			//nudV
			//


			this.nudV.ForeColor = System.Drawing.SystemColors.WindowText;
			this.nudV.Location = new System.Drawing.Point(337, 235);
			this.nudV.Name = "nudV";
			this.nudV.Size = new System.Drawing.Size(44, 20);
			this.nudV.TabIndex = 55;
			this.nudV.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			//
			//nudS
			//


			this.nudS.ForeColor = System.Drawing.SystemColors.WindowText;
			this.nudS.Location = new System.Drawing.Point(337, 209);
			this.nudS.Name = "nudS";
			this.nudS.Size = new System.Drawing.Size(44, 20);
			this.nudS.TabIndex = 54;
			this.nudS.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			//
			//lblB
			//


			this.lblB.ForeColor = System.Drawing.Color.Blue;
			this.lblB.Location = new System.Drawing.Point(208, 136);
			this.lblB.Name = "lblB";
			this.lblB.Size = new System.Drawing.Size(23, 20);
			this.lblB.TabIndex = 48;
			this.lblB.Text = "B:";
			this.lblB.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			//
			//lblG
			//


			this.lblG.ForeColor = System.Drawing.Color.Green;
			this.lblG.Location = new System.Drawing.Point(208, 110);
			this.lblG.Name = "lblG";
			this.lblG.Size = new System.Drawing.Size(23, 20);
			this.lblG.TabIndex = 47;
			this.lblG.Text = "G:";
			this.lblG.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			//
			//lblR
			//


			this.lblR.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
			this.lblR.ForeColor = System.Drawing.Color.Red;
			this.lblR.Location = new System.Drawing.Point(208, 84);
			this.lblR.Name = "lblR";
			this.lblR.Size = new System.Drawing.Size(23, 20);
			this.lblR.TabIndex = 46;
			this.lblR.Text = "R:";
			this.lblR.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			//
			//lblA
			//


			this.lblA.Location = new System.Drawing.Point(208, 36);
			this.lblA.Name = "lblA";
			this.lblA.Size = new System.Drawing.Size(23, 20);
			this.lblA.TabIndex = 45;
			this.lblA.Text = "A:";
			this.lblA.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			//
			//lblRGB
			//


			this.lblRGB.AutoSize = true;
			this.lblRGB.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, (byte)0);
			this.lblRGB.Location = new System.Drawing.Point(208, 68);
			this.lblRGB.Name = "lblRGB";
			this.lblRGB.Size = new System.Drawing.Size(34, 13);
			this.lblRGB.TabIndex = 44;
			this.lblRGB.Text = "*RGB";
			//
			//lblAlpha
			//


			this.lblAlpha.AutoSize = true;
			this.lblAlpha.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, (byte)0);
			this.lblAlpha.Location = new System.Drawing.Point(208, 20);
			this.lblAlpha.Name = "lblAlpha";
			this.lblAlpha.Size = new System.Drawing.Size(47, 13);
			this.lblAlpha.TabIndex = 43;
			this.lblAlpha.Text = "*Opacity";
			//
			//pnlR
			//


			this.pnlR.Location = new System.Drawing.Point(235, 90);
			this.pnlR.Name = "pnlR";
			this.pnlR.Size = new System.Drawing.Size(100, 11);
			this.pnlR.TabIndex = 35;
			//
			//pnlG
			//


			this.pnlG.Location = new System.Drawing.Point(235, 115);
			this.pnlG.Name = "pnlG";
			this.pnlG.Size = new System.Drawing.Size(100, 11);
			this.pnlG.TabIndex = 34;
			//
			//pnlA
			//


			this.pnlA.Location = new System.Drawing.Point(235, 40);
			this.pnlA.Name = "pnlA";
			this.pnlA.Size = new System.Drawing.Size(100, 11);
			this.pnlA.TabIndex = 33;
			//
			//pnlB
			//


			this.pnlB.Location = new System.Drawing.Point(235, 140);
			this.pnlB.Name = "pnlB";
			this.pnlB.Size = new System.Drawing.Size(100, 11);
			this.pnlB.TabIndex = 36;
			//
			//nudA
			//


			this.nudA.Location = new System.Drawing.Point(337, 36);
			this.nudA.Maximum = new decimal(new int[] {
				        255,
				        0,
				        0,
				        0
			});
			this.nudA.Name = "nudA";
			this.nudA.Size = new System.Drawing.Size(44, 20);
			this.nudA.TabIndex = 37;
			this.nudA.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			//
			//nudR
			//


			this.nudR.ForeColor = System.Drawing.Color.Red;
			this.nudR.Location = new System.Drawing.Point(337, 84);
			this.nudR.Maximum = new decimal(new int[] {
				        255,
				        0,
				        0,
				        0
			});
			this.nudR.Name = "nudR";
			this.nudR.Size = new System.Drawing.Size(44, 20);
			this.nudR.TabIndex = 38;
			this.nudR.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			//
			//nudB
			//


			this.nudB.ForeColor = System.Drawing.Color.Blue;
			this.nudB.Location = new System.Drawing.Point(337, 136);
			this.nudB.Maximum = new decimal(new int[] {
				        255,
				        0,
				        0,
				        0
			});
			this.nudB.Name = "nudB";
			this.nudB.Size = new System.Drawing.Size(44, 20);
			this.nudB.TabIndex = 40;
			this.nudB.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			//
			//nudG
			//


			this.nudG.ForeColor = System.Drawing.Color.Green;
			this.nudG.Location = new System.Drawing.Point(337, 110);
			this.nudG.Maximum = new decimal(new int[] {
				        255,
				        0,
				        0,
				        0
			});
			this.nudG.Name = "nudG";
			this.nudG.Size = new System.Drawing.Size(44, 20);
			this.nudG.TabIndex = 39;
			this.nudG.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			//
			//pnlSelectedColor
			//


			this.pnlSelectedColor.Location = new System.Drawing.Point(7, 6);
			this.pnlSelectedColor.Name = "pnlSelectedColor";
			this.pnlSelectedColor.Size = new System.Drawing.Size(32, 32);
			this.pnlSelectedColor.TabIndex = 42;
			//
			//pnlColorCircle
			//


			this.pnlColorCircle.Location = new System.Drawing.Point(28, 28);
			this.pnlColorCircle.Name = "pnlColorCircle";
			this.pnlColorCircle.Size = new System.Drawing.Size(150, 150);
			this.pnlColorCircle.TabIndex = 41;
			//
			//pnlPalette
			//


			this.pnlPalette.Controls.Add(this.btnDefaultPalette);
			this.pnlPalette.Controls.Add(this.btnImportPalette);
			this.pnlPalette.Controls.Add(this.btnExportPalette);
			this.pnlPalette.Controls.Add(this.pnlCol1);
			this.pnlPalette.Controls.Add(this.pnlCol12);
			this.pnlPalette.Controls.Add(this.pnlCol2);
			this.pnlPalette.Controls.Add(this.pnlCol13);
			this.pnlPalette.Controls.Add(this.pnlCol3);
			this.pnlPalette.Controls.Add(this.pnlCol14);
			this.pnlPalette.Controls.Add(this.pnlCol4);
			this.pnlPalette.Controls.Add(this.pnlCol15);
			this.pnlPalette.Controls.Add(this.pnlCol5);
			this.pnlPalette.Controls.Add(this.pnlCol16);
			this.pnlPalette.Controls.Add(this.pnlCol6);
			this.pnlPalette.Controls.Add(this.pnlCol22);
			this.pnlPalette.Controls.Add(this.pnlCol17);
			this.pnlPalette.Controls.Add(this.pnlCol11);
			this.pnlPalette.Controls.Add(this.pnlCol7);
			this.pnlPalette.Controls.Add(this.pnlCol21);
			this.pnlPalette.Controls.Add(this.pnlCol18);
			this.pnlPalette.Controls.Add(this.pnlCol10);
			this.pnlPalette.Controls.Add(this.pnlCol8);
			this.pnlPalette.Controls.Add(this.pnlCol20);
			this.pnlPalette.Controls.Add(this.pnlCol19);
			this.pnlPalette.Controls.Add(this.pnlCol9);
			this.pnlPalette.Location = new System.Drawing.Point(7, 195);
			this.pnlPalette.Name = "pnlPalette";
			this.pnlPalette.Size = new System.Drawing.Size(184, 60);
			this.pnlPalette.TabIndex = 64;
			//
			//btnDefaultPalette
			//


			this.btnDefaultPalette.Location = new System.Drawing.Point(120, 35);
			this.btnDefaultPalette.Name = "btnDefaultPalette";
			this.btnDefaultPalette.Size = new System.Drawing.Size(51, 20);
			this.btnDefaultPalette.TabIndex = 66;
			this.btnDefaultPalette.Text = "*DefaultColorPalette";
			this.btnDefaultPalette.UseVisualStyleBackColor = true;
			//
			//btnImportPalette
			//


			this.btnImportPalette.Location = new System.Drawing.Point(6, 35);
			this.btnImportPalette.Name = "btnImportPalette";
			this.btnImportPalette.Size = new System.Drawing.Size(51, 20);
			this.btnImportPalette.TabIndex = 65;
			this.btnImportPalette.Text = "*ImportColorPalette";
			this.btnImportPalette.UseVisualStyleBackColor = true;
			//
			//btnExportPalette
			//


			this.btnExportPalette.Location = new System.Drawing.Point(63, 35);
			this.btnExportPalette.Name = "btnExportPalette";
			this.btnExportPalette.Size = new System.Drawing.Size(51, 20);
			this.btnExportPalette.TabIndex = 64;
			this.btnExportPalette.Text = "*ExportColorPalette";
			this.btnExportPalette.UseVisualStyleBackColor = true;
			//
			//cmbSysColors
			//


			this.cmbSysColors.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
			this.cmbSysColors.DropDownHeight = 500;
			this.cmbSysColors.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbSysColors.DropDownWidth = 128;
			this.cmbSysColors.FormattingEnabled = true;
			this.cmbSysColors.IntegralHeight = false;
			this.cmbSysColors.Location = new System.Drawing.Point(63, 6);
			this.cmbSysColors.Name = "cmbSysColors";
			this.cmbSysColors.Size = new System.Drawing.Size(128, 21);
			this.cmbSysColors.TabIndex = 20;
			//
			//lblPalette
			//


			this.lblPalette.AutoSize = true;
			this.lblPalette.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, (byte)0);
			this.lblPalette.Location = new System.Drawing.Point(4, 178);
			this.lblPalette.Name = "lblPalette";
			this.lblPalette.Size = new System.Drawing.Size(40, 13);
			this.lblPalette.TabIndex = 65;
			this.lblPalette.Text = "Palette";
			//
			//btnEyeDropper
			//


			this.btnEyeDropper.FlatAppearance.BorderSize = 0;
			this.btnEyeDropper.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.Control;
			this.btnEyeDropper.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.Control;
			this.btnEyeDropper.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btnEyeDropper.Image = global::ValvoTra.My.Resources.Resources._20x20_Pipette;
			this.btnEyeDropper.Location = new System.Drawing.Point(41, 6);
			this.btnEyeDropper.Name = "btnEyeDropper";
			this.btnEyeDropper.Size = new System.Drawing.Size(20, 21);
			this.btnEyeDropper.TabIndex = 63;
			this.btnEyeDropper.UseVisualStyleBackColor = true;
			//
			//CustomColorDialog
			//


			this.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
			this.CancelButton = this.btnCancel;
			this.ClientSize = new System.Drawing.Size(389, 303);
			this.Controls.Add(this.cmbSysColors);
			this.Controls.Add(this.lblPalette);
			this.Controls.Add(this.pnlPalette);
			this.Controls.Add(this.btnEyeDropper);
			this.Controls.Add(this.pnlColorCircle);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.btnOK);
			this.Controls.Add(this.lblV);
			this.Controls.Add(this.lblS);
			this.Controls.Add(this.lblH);
			this.Controls.Add(this.lblHSV);
			this.Controls.Add(this.pnlH);
			this.Controls.Add(this.pnlS);
			this.Controls.Add(this.pnlV);
			this.Controls.Add(this.nudH);
			this.Controls.Add(this.nudV);
			this.Controls.Add(this.nudS);
			this.Controls.Add(this.lblB);
			this.Controls.Add(this.lblG);
			this.Controls.Add(this.lblR);
			this.Controls.Add(this.lblA);
			this.Controls.Add(this.lblRGB);
			this.Controls.Add(this.lblAlpha);
			this.Controls.Add(this.pnlR);
			this.Controls.Add(this.pnlG);
			this.Controls.Add(this.pnlA);
			this.Controls.Add(this.pnlB);
			this.Controls.Add(this.nudA);
			this.Controls.Add(this.nudR);
			this.Controls.Add(this.nudB);
			this.Controls.Add(this.nudG);
			this.Controls.Add(this.pnlSelectedColor);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "CustomColorDialog";
			this.ShowInTaskbar = false;
			this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "*frmCustomColorDialog";
			((System.ComponentModel.ISupportInitialize)this.nudH).EndInit();
			((System.ComponentModel.ISupportInitialize)this.nudV).EndInit();
			((System.ComponentModel.ISupportInitialize)this.nudS).EndInit();
			((System.ComponentModel.ISupportInitialize)this.nudA).EndInit();
			((System.ComponentModel.ISupportInitialize)this.nudR).EndInit();
			((System.ComponentModel.ISupportInitialize)this.nudB).EndInit();
			((System.ComponentModel.ISupportInitialize)this.nudG).EndInit();
			this.pnlPalette.ResumeLayout(false);
			this.ResumeLayout(false);
			this.PerformLayout();
		}
		internal virtual System.Windows.Forms.Button btnCancel
		{
			get
			{
				return _btnCancel;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_btnCancel = value;
			}
		}
		private System.Windows.Forms.Button _btnCancel;

		internal virtual System.Windows.Forms.Button btnOK
		{
			get
			{
				return _btnOK;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				System.EventHandler EventHandler = this.btnOK_Click;
				if (_btnOK != null)
				{
					_btnOK.Click -= EventHandler;
				}

				_btnOK = value;
				if (_btnOK != null)
				{
					_btnOK.Click += EventHandler;
				}
			}
		}
		private System.Windows.Forms.Button _btnOK;

		internal virtual System.Windows.Forms.Label lblV
		{
			get
			{
				return _lblV;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_lblV = value;
			}
		}
		private System.Windows.Forms.Label _lblV;

		internal virtual System.Windows.Forms.Label lblS
		{
			get
			{
				return _lblS;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_lblS = value;
			}
		}
		private System.Windows.Forms.Label _lblS;

		internal virtual System.Windows.Forms.Label lblH
		{
			get
			{
				return _lblH;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_lblH = value;
			}
		}
		private System.Windows.Forms.Label _lblH;

		internal virtual System.Windows.Forms.Label lblHSV
		{
			get
			{
				return _lblHSV;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_lblHSV = value;
			}
		}
		private System.Windows.Forms.Label _lblHSV;

		internal virtual System.Windows.Forms.Panel pnlH
		{
			get
			{
				return _pnlH;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_pnlH = value;
			}
		}
		private System.Windows.Forms.Panel _pnlH;

		internal virtual System.Windows.Forms.Panel pnlS
		{
			get
			{
				return _pnlS;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_pnlS = value;
			}
		}
		private System.Windows.Forms.Panel _pnlS;

		internal virtual System.Windows.Forms.Panel pnlV
		{
			get
			{
				return _pnlV;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_pnlV = value;
			}
		}
		private System.Windows.Forms.Panel _pnlV;

		internal virtual System.Windows.Forms.NumericUpDown nudH
		{
			get
			{
				return _nudH;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				System.EventHandler EventHandler = this.NumericUpDown_HSV_ValueChanged;
				if (_nudH != null)
				{
					_nudH.ValueChanged -= EventHandler;
				}

				_nudH = value;
				if (_nudH != null)
				{
					_nudH.ValueChanged += EventHandler;
				}
			}
		}
		private System.Windows.Forms.NumericUpDown _nudH;

		internal virtual System.Windows.Forms.NumericUpDown nudV
		{
			get
			{
				return _nudV;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				System.EventHandler EventHandler = this.NumericUpDown_HSV_ValueChanged;
				if (_nudV != null)
				{
					_nudV.ValueChanged -= EventHandler;
				}

				_nudV = value;
				if (_nudV != null)
				{
					_nudV.ValueChanged += EventHandler;
				}
			}
		}
		private System.Windows.Forms.NumericUpDown _nudV;

		internal virtual System.Windows.Forms.NumericUpDown nudS
		{
			get
			{
				return _nudS;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				System.EventHandler EventHandler = this.NumericUpDown_HSV_ValueChanged;
				if (_nudS != null)
				{
					_nudS.ValueChanged -= EventHandler;
				}

				_nudS = value;
				if (_nudS != null)
				{
					_nudS.ValueChanged += EventHandler;
				}
			}
		}
		private System.Windows.Forms.NumericUpDown _nudS;

		internal virtual System.Windows.Forms.Label lblB
		{
			get
			{
				return _lblB;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_lblB = value;
			}
		}
		private System.Windows.Forms.Label _lblB;

		internal virtual System.Windows.Forms.Label lblG
		{
			get
			{
				return _lblG;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_lblG = value;
			}
		}
		private System.Windows.Forms.Label _lblG;

		internal virtual System.Windows.Forms.Label lblR
		{
			get
			{
				return _lblR;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_lblR = value;
			}
		}
		private System.Windows.Forms.Label _lblR;

		internal virtual System.Windows.Forms.Label lblA
		{
			get
			{
				return _lblA;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_lblA = value;
			}
		}
		private System.Windows.Forms.Label _lblA;

		internal virtual System.Windows.Forms.Label lblRGB
		{
			get
			{
				return _lblRGB;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_lblRGB = value;
			}
		}
		private System.Windows.Forms.Label _lblRGB;

		internal virtual System.Windows.Forms.Label lblAlpha
		{
			get
			{
				return _lblAlpha;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_lblAlpha = value;
			}
		}
		private System.Windows.Forms.Label _lblAlpha;

		internal virtual System.Windows.Forms.Panel pnlR
		{
			get
			{
				return _pnlR;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_pnlR = value;
			}
		}
		private System.Windows.Forms.Panel _pnlR;

		internal virtual System.Windows.Forms.Panel pnlG
		{
			get
			{
				return _pnlG;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_pnlG = value;
			}
		}
		private System.Windows.Forms.Panel _pnlG;

		internal virtual System.Windows.Forms.Panel pnlA
		{
			get
			{
				return _pnlA;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_pnlA = value;
			}
		}
		private System.Windows.Forms.Panel _pnlA;

		internal virtual System.Windows.Forms.Panel pnlB
		{
			get
			{
				return _pnlB;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_pnlB = value;
			}
		}
		private System.Windows.Forms.Panel _pnlB;

		internal virtual System.Windows.Forms.NumericUpDown nudA
		{
			get
			{
				return _nudA;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				System.EventHandler EventHandler = this.NumericUpDown_RGB_ValueChanged;
				if (_nudA != null)
				{
					_nudA.ValueChanged -= EventHandler;
				}

				_nudA = value;
				if (_nudA != null)
				{
					_nudA.ValueChanged += EventHandler;
				}
			}
		}
		private System.Windows.Forms.NumericUpDown _nudA;

		internal virtual System.Windows.Forms.NumericUpDown nudR
		{
			get
			{
				return _nudR;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				System.EventHandler EventHandler = this.NumericUpDown_RGB_ValueChanged;
				if (_nudR != null)
				{
					_nudR.ValueChanged -= EventHandler;
				}

				_nudR = value;
				if (_nudR != null)
				{
					_nudR.ValueChanged += EventHandler;
				}
			}
		}
		private System.Windows.Forms.NumericUpDown _nudR;

		internal virtual System.Windows.Forms.NumericUpDown nudB
		{
			get
			{
				return _nudB;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				System.EventHandler EventHandler = this.NumericUpDown_RGB_ValueChanged;
				if (_nudB != null)
				{
					_nudB.ValueChanged -= EventHandler;
				}

				_nudB = value;
				if (_nudB != null)
				{
					_nudB.ValueChanged += EventHandler;
				}
			}
		}
		private System.Windows.Forms.NumericUpDown _nudB;

		internal virtual System.Windows.Forms.NumericUpDown nudG
		{
			get
			{
				return _nudG;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				System.EventHandler EventHandler = this.NumericUpDown_RGB_ValueChanged;
				if (_nudG != null)
				{
					_nudG.ValueChanged -= EventHandler;
				}

				_nudG = value;
				if (_nudG != null)
				{
					_nudG.ValueChanged += EventHandler;
				}
			}
		}
		private System.Windows.Forms.NumericUpDown _nudG;

		internal virtual System.Windows.Forms.Panel pnlSelectedColor
		{
			get
			{
				return _pnlSelectedColor;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_pnlSelectedColor = value;
			}
		}
		private System.Windows.Forms.Panel _pnlSelectedColor;

		internal virtual System.Windows.Forms.Panel pnlColorCircle
		{
			get
			{
				return _pnlColorCircle;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_pnlColorCircle = value;
			}
		}
		private System.Windows.Forms.Panel _pnlColorCircle;

		internal virtual System.Windows.Forms.Panel pnlCol22
		{
			get
			{
				return _pnlCol22;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_pnlCol22 = value;
			}
		}
		private System.Windows.Forms.Panel _pnlCol22;

		internal virtual System.Windows.Forms.Panel pnlCol11
		{
			get
			{
				return _pnlCol11;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_pnlCol11 = value;
			}
		}
		private System.Windows.Forms.Panel _pnlCol11;

		internal virtual System.Windows.Forms.Panel pnlCol21
		{
			get
			{
				return _pnlCol21;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_pnlCol21 = value;
			}
		}
		private System.Windows.Forms.Panel _pnlCol21;

		internal virtual System.Windows.Forms.Panel pnlCol10
		{
			get
			{
				return _pnlCol10;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_pnlCol10 = value;
			}
		}
		private System.Windows.Forms.Panel _pnlCol10;

		internal virtual System.Windows.Forms.Panel pnlCol20
		{
			get
			{
				return _pnlCol20;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_pnlCol20 = value;
			}
		}
		private System.Windows.Forms.Panel _pnlCol20;

		internal virtual System.Windows.Forms.Panel pnlCol9
		{
			get
			{
				return _pnlCol9;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_pnlCol9 = value;
			}
		}
		private System.Windows.Forms.Panel _pnlCol9;

		internal virtual System.Windows.Forms.Panel pnlCol19
		{
			get
			{
				return _pnlCol19;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_pnlCol19 = value;
			}
		}
		private System.Windows.Forms.Panel _pnlCol19;

		internal virtual System.Windows.Forms.Panel pnlCol8
		{
			get
			{
				return _pnlCol8;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_pnlCol8 = value;
			}
		}
		private System.Windows.Forms.Panel _pnlCol8;

		internal virtual System.Windows.Forms.Panel pnlCol18
		{
			get
			{
				return _pnlCol18;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_pnlCol18 = value;
			}
		}
		private System.Windows.Forms.Panel _pnlCol18;

		internal virtual System.Windows.Forms.Panel pnlCol7
		{
			get
			{
				return _pnlCol7;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_pnlCol7 = value;
			}
		}
		private System.Windows.Forms.Panel _pnlCol7;

		internal virtual System.Windows.Forms.Panel pnlCol17
		{
			get
			{
				return _pnlCol17;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_pnlCol17 = value;
			}
		}
		private System.Windows.Forms.Panel _pnlCol17;

		internal virtual System.Windows.Forms.Panel pnlCol6
		{
			get
			{
				return _pnlCol6;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_pnlCol6 = value;
			}
		}
		private System.Windows.Forms.Panel _pnlCol6;

		internal virtual System.Windows.Forms.Panel pnlCol16
		{
			get
			{
				return _pnlCol16;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_pnlCol16 = value;
			}
		}
		private System.Windows.Forms.Panel _pnlCol16;

		internal virtual System.Windows.Forms.Panel pnlCol5
		{
			get
			{
				return _pnlCol5;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_pnlCol5 = value;
			}
		}
		private System.Windows.Forms.Panel _pnlCol5;

		internal virtual System.Windows.Forms.Panel pnlCol15
		{
			get
			{
				return _pnlCol15;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_pnlCol15 = value;
			}
		}
		private System.Windows.Forms.Panel _pnlCol15;

		internal virtual System.Windows.Forms.Panel pnlCol4
		{
			get
			{
				return _pnlCol4;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_pnlCol4 = value;
			}
		}
		private System.Windows.Forms.Panel _pnlCol4;

		internal virtual System.Windows.Forms.Panel pnlCol14
		{
			get
			{
				return _pnlCol14;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_pnlCol14 = value;
			}
		}
		private System.Windows.Forms.Panel _pnlCol14;

		internal virtual System.Windows.Forms.Panel pnlCol3
		{
			get
			{
				return _pnlCol3;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_pnlCol3 = value;
			}
		}
		private System.Windows.Forms.Panel _pnlCol3;

		internal virtual System.Windows.Forms.Panel pnlCol13
		{
			get
			{
				return _pnlCol13;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_pnlCol13 = value;
			}
		}
		private System.Windows.Forms.Panel _pnlCol13;

		internal virtual System.Windows.Forms.Panel pnlCol2
		{
			get
			{
				return _pnlCol2;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_pnlCol2 = value;
			}
		}
		private System.Windows.Forms.Panel _pnlCol2;

		internal virtual System.Windows.Forms.Panel pnlCol12
		{
			get
			{
				return _pnlCol12;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_pnlCol12 = value;
			}
		}
		private System.Windows.Forms.Panel _pnlCol12;

		internal virtual System.Windows.Forms.Button btnEyeDropper
		{
			get
			{
				return _btnEyeDropper;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				System.Windows.Forms.MouseEventHandler MouseHandler = this.btnEyeDropper_MouseUp;
				System.Windows.Forms.MouseEventHandler MouseHandler1 = this.btnEyeDropper_MouseDown;
				System.Windows.Forms.MouseEventHandler MouseHandler2 = this.btnEyeDropper_MouseMove;
				System.EventHandler EventHandler = this.btnEyeDropper_MouseLeave;
				System.EventHandler EventHandler1 = this.btnEyeDropper_MouseEnter;
				if (_btnEyeDropper != null)
				{
					_btnEyeDropper.MouseUp -= MouseHandler;
					_btnEyeDropper.MouseDown -= MouseHandler1;
					_btnEyeDropper.MouseMove -= MouseHandler2;
					_btnEyeDropper.MouseLeave -= EventHandler;
					_btnEyeDropper.MouseEnter -= EventHandler1;
				}

				_btnEyeDropper = value;
				if (_btnEyeDropper != null)
				{
					_btnEyeDropper.MouseUp += MouseHandler;
					_btnEyeDropper.MouseDown += MouseHandler1;
					_btnEyeDropper.MouseMove += MouseHandler2;
					_btnEyeDropper.MouseLeave += EventHandler;
					_btnEyeDropper.MouseEnter += EventHandler1;
				}
			}
		}
		private System.Windows.Forms.Button _btnEyeDropper;

		internal virtual System.Windows.Forms.Panel pnlPalette
		{
			get
			{
				return _pnlPalette;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_pnlPalette = value;
			}
		}
		private System.Windows.Forms.Panel _pnlPalette;

		internal virtual System.Windows.Forms.ComboBox cmbSysColors
		{
			get
			{
				return _cmbSysColors;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				System.EventHandler EventHandler = this.cmbSysColors_SelectedIndexChanged;
				System.Windows.Forms.DrawItemEventHandler DrawItemEventHandler = this.cmbSysColors_DrawItem;
				if (_cmbSysColors != null)
				{
					_cmbSysColors.SelectedIndexChanged -= EventHandler;
					_cmbSysColors.DrawItem -= DrawItemEventHandler;
				}

				_cmbSysColors = value;
				if (_cmbSysColors != null)
				{
					_cmbSysColors.SelectedIndexChanged += EventHandler;
					_cmbSysColors.DrawItem += DrawItemEventHandler;
				}
			}
		}
		private System.Windows.Forms.ComboBox _cmbSysColors;

		internal virtual System.Windows.Forms.Button btnImportPalette
		{
			get
			{
				return _btnImportPalette;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				System.EventHandler EventHandler = this.btnImportPalette_Click;
				if (_btnImportPalette != null)
				{
					_btnImportPalette.Click -= EventHandler;
				}

				_btnImportPalette = value;
				if (_btnImportPalette != null)
				{
					_btnImportPalette.Click += EventHandler;
				}
			}
		}
		private System.Windows.Forms.Button _btnImportPalette;

		internal virtual System.Windows.Forms.Button btnExportPalette
		{
			get
			{
				return _btnExportPalette;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				System.EventHandler EventHandler = this.btnExportPalette_Click;
				if (_btnExportPalette != null)
				{
					_btnExportPalette.Click -= EventHandler;
				}

				_btnExportPalette = value;
				if (_btnExportPalette != null)
				{
					_btnExportPalette.Click += EventHandler;
				}
			}
		}
		private System.Windows.Forms.Button _btnExportPalette;

		internal virtual System.Windows.Forms.Label lblPalette
		{
			get
			{
				return _lblPalette;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_lblPalette = value;
			}
		}
		private System.Windows.Forms.Label _lblPalette;

		internal virtual System.Windows.Forms.Button btnDefaultPalette
		{
			get
			{
				return _btnDefaultPalette;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				System.EventHandler EventHandler = this.btnDefaultPalette_Click;
				if (_btnDefaultPalette != null)
				{
					_btnDefaultPalette.Click -= EventHandler;
				}

				_btnDefaultPalette = value;
				if (_btnDefaultPalette != null)
				{
					_btnDefaultPalette.Click += EventHandler;
				}
			}
		}
		private System.Windows.Forms.Button _btnDefaultPalette;

		internal virtual System.Windows.Forms.Panel pnlCol1
		{
			get
			{
				return _pnlCol1;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_pnlCol1 = value;
			}
		}
		private System.Windows.Forms.Panel _pnlCol1;
	}
}
