namespace ValvoTra
{
	public partial class frmLanneTecPaint : WeifenLuo.WinFormsUI.Docking.DockContent
	{
		private void InitializeComponent()
		{
components = new System.ComponentModel.Container();
System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmLanneTecPaint));
this.grpColorSelection = new System.Windows.Forms.GroupBox();
this.nudG = new System.Windows.Forms.NumericUpDown();
this.nudB = new System.Windows.Forms.NumericUpDown();
this.nudA = new System.Windows.Forms.NumericUpDown();
this.nudR = new System.Windows.Forms.NumericUpDown();
this.lblColor28 = new System.Windows.Forms.Label();
this.lblColor14 = new System.Windows.Forms.Label();
this.lblColor27 = new System.Windows.Forms.Label();
this.lblColor13 = new System.Windows.Forms.Label();
this.lblColor26 = new System.Windows.Forms.Label();
this.lblColor12 = new System.Windows.Forms.Label();
this.lblColor25 = new System.Windows.Forms.Label();
this.lblColor11 = new System.Windows.Forms.Label();
this.lblColor24 = new System.Windows.Forms.Label();
this.lblColor10 = new System.Windows.Forms.Label();
this.lblColor23 = new System.Windows.Forms.Label();
this.lblColor9 = new System.Windows.Forms.Label();
this.lblColor22 = new System.Windows.Forms.Label();
this.lblColor8 = new System.Windows.Forms.Label();
this.lblColor21 = new System.Windows.Forms.Label();
this.lblColor7 = new System.Windows.Forms.Label();
this.lblColor20 = new System.Windows.Forms.Label();
this.lblColor6 = new System.Windows.Forms.Label();
this.lblColor19 = new System.Windows.Forms.Label();
this.lblColor5 = new System.Windows.Forms.Label();
this.lblColor18 = new System.Windows.Forms.Label();
this.lblColor4 = new System.Windows.Forms.Label();
this.lblColor17 = new System.Windows.Forms.Label();
this.lblColor3 = new System.Windows.Forms.Label();
this.lblColor16 = new System.Windows.Forms.Label();
this.lblColor2 = new System.Windows.Forms.Label();
this.lblColor15 = new System.Windows.Forms.Label();
this.lblColor1 = new System.Windows.Forms.Label();
this.lblPrimaryColor = new System.Windows.Forms.Label();
this.lblSecondaryColor = new System.Windows.Forms.Label();
this.grpBorderFilling = new System.Windows.Forms.GroupBox();
this.rdbFilling = new System.Windows.Forms.RadioButton();
this.rdbBorderFilling = new System.Windows.Forms.RadioButton();
this.rdbBorder = new System.Windows.Forms.RadioButton();
this.grpPenSize = new System.Windows.Forms.GroupBox();
this.nudLineWidth = new System.Windows.Forms.NumericUpDown();
this.grpColorGradient = new System.Windows.Forms.GroupBox();
this.rdbGradientNone = new System.Windows.Forms.RadioButton();
this.rdbGradientDiagonal2 = new System.Windows.Forms.RadioButton();
this.rdbGradientDiagonal1 = new System.Windows.Forms.RadioButton();
this.rdbGradientVertical = new System.Windows.Forms.RadioButton();
this.rdbGradientHorizontal = new System.Windows.Forms.RadioButton();
this.SelectionMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
this.CopyToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
this.CutToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
this.DeleteToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
this.ToolStripSeparator6 = new System.Windows.Forms.ToolStripSeparator();
this.HorizontalToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
this.VertikalToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
this.ToolStripSeparator7 = new System.Windows.Forms.ToolStripSeparator();
this.RotateToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
this.Rotate90 = new System.Windows.Forms.ToolStripMenuItem();
this.Rotate180 = new System.Windows.Forms.ToolStripMenuItem();
this.Rotate270 = new System.Windows.Forms.ToolStripMenuItem();
this.ImageMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
this.PasteToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
this.DescToolTip = new System.Windows.Forms.ToolTip(this.components);
this.tmrSelection = new System.Windows.Forms.Timer(this.components);
this.grpFont = new System.Windows.Forms.GroupBox();
this.chkDropShadow = new System.Windows.Forms.CheckBox();
this.chkUnderlined = new System.Windows.Forms.CheckBox();
this.chkItalic = new System.Windows.Forms.CheckBox();
this.chkBold = new System.Windows.Forms.CheckBox();
this.cmbFont = new System.Windows.Forms.ComboBox();
this.tlsPaintingTools = new ValvoTra.LanneTecToolStrip();
this.tlbPen = new System.Windows.Forms.ToolStripButton();
this.ToolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
this.tlbRectangleSelect = new System.Windows.Forms.ToolStripButton();
this.tlbFreeHandSelect = new System.Windows.Forms.ToolStripButton();
this.ToolStripSeparator5 = new System.Windows.Forms.ToolStripSeparator();
this.tlbLine = new System.Windows.Forms.ToolStripButton();
this.tlbRectangle = new System.Windows.Forms.ToolStripButton();
this.tlbEllipse = new System.Windows.Forms.ToolStripButton();
this.tlbPolygon = new System.Windows.Forms.ToolStripButton();
this.ToolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
this.tlbText = new System.Windows.Forms.ToolStripButton();
this.tlbImageImport = new System.Windows.Forms.ToolStripButton();
this.tlbBucket = new System.Windows.Forms.ToolStripButton();
this.tlbReplaceColor = new System.Windows.Forms.ToolStripButton();
this.tlbPipette = new System.Windows.Forms.ToolStripButton();
this.ToolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
this.tlbRubber = new System.Windows.Forms.ToolStripButton();
this.tlbDiscard = new System.Windows.Forms.ToolStripButton();
this.tlbRedo = new System.Windows.Forms.ToolStripButton();
this.tlbUndo = new System.Windows.Forms.ToolStripButton();
this.ToolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
this.ToolStripSeparator8 = new System.Windows.Forms.ToolStripSeparator();
this.tlbZoomNone = new System.Windows.Forms.ToolStripButton();
this.tlbZoom2X = new System.Windows.Forms.ToolStripButton();
this.tlbZoom4X = new System.Windows.Forms.ToolStripButton();
this.cmbImageTexture = new ValvoTra.ImageComboBox();
this.cmbTexture = new ValvoTra.ImageComboBox();
this.grpColorSelection.SuspendLayout();
((System.ComponentModel.ISupportInitialize)this.nudG).BeginInit();
((System.ComponentModel.ISupportInitialize)this.nudB).BeginInit();
((System.ComponentModel.ISupportInitialize)this.nudA).BeginInit();
((System.ComponentModel.ISupportInitialize)this.nudR).BeginInit();
this.grpBorderFilling.SuspendLayout();
this.grpPenSize.SuspendLayout();
((System.ComponentModel.ISupportInitialize)this.nudLineWidth).BeginInit();
this.grpColorGradient.SuspendLayout();
this.SelectionMenu.SuspendLayout();
this.ImageMenu.SuspendLayout();
this.grpFont.SuspendLayout();
this.tlsPaintingTools.SuspendLayout();
this.SuspendLayout();
//
//grpColorSelection
//
this.grpColorSelection.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
this.grpColorSelection.Controls.Add(this.nudG);
this.grpColorSelection.Controls.Add(this.nudB);
this.grpColorSelection.Controls.Add(this.nudA);
this.grpColorSelection.Controls.Add(this.nudR);
this.grpColorSelection.Controls.Add(this.lblColor28);
this.grpColorSelection.Controls.Add(this.lblColor14);
this.grpColorSelection.Controls.Add(this.lblColor27);
this.grpColorSelection.Controls.Add(this.lblColor13);
this.grpColorSelection.Controls.Add(this.lblColor26);
this.grpColorSelection.Controls.Add(this.lblColor12);
this.grpColorSelection.Controls.Add(this.lblColor25);
this.grpColorSelection.Controls.Add(this.lblColor11);
this.grpColorSelection.Controls.Add(this.lblColor24);
this.grpColorSelection.Controls.Add(this.lblColor10);
this.grpColorSelection.Controls.Add(this.lblColor23);
this.grpColorSelection.Controls.Add(this.lblColor9);
this.grpColorSelection.Controls.Add(this.lblColor22);
this.grpColorSelection.Controls.Add(this.lblColor8);
this.grpColorSelection.Controls.Add(this.lblColor21);
this.grpColorSelection.Controls.Add(this.lblColor7);
this.grpColorSelection.Controls.Add(this.lblColor20);
this.grpColorSelection.Controls.Add(this.lblColor6);
this.grpColorSelection.Controls.Add(this.lblColor19);
this.grpColorSelection.Controls.Add(this.lblColor5);
this.grpColorSelection.Controls.Add(this.lblColor18);
this.grpColorSelection.Controls.Add(this.lblColor4);
this.grpColorSelection.Controls.Add(this.lblColor17);
this.grpColorSelection.Controls.Add(this.lblColor3);
this.grpColorSelection.Controls.Add(this.lblColor16);
this.grpColorSelection.Controls.Add(this.lblColor2);
this.grpColorSelection.Controls.Add(this.lblColor15);
this.grpColorSelection.Controls.Add(this.lblColor1);
this.grpColorSelection.Controls.Add(this.lblPrimaryColor);
this.grpColorSelection.Controls.Add(this.lblSecondaryColor);
this.grpColorSelection.Location = new System.Drawing.Point(6, 31);
this.grpColorSelection.Name = "grpColorSelection";
this.grpColorSelection.Size = new System.Drawing.Size(263, 84);
this.grpColorSelection.TabIndex = 38;
this.grpColorSelection.TabStop = false;
this.grpColorSelection.Text = "*frmPaint_grpColor";
//
//nudG
//
this.nudG.ForeColor = System.Drawing.Color.Green;
this.nudG.Location = new System.Drawing.Point(155, 53);
this.nudG.Maximum = new decimal(new int[] {255, 0, 0, 0});
this.nudG.Name = "nudG";
this.nudG.Size = new System.Drawing.Size(45, 20);
this.nudG.TabIndex = 36;
this.nudG.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
this.DescToolTip.SetToolTip(this.nudG, "*LanneTecPaint_Green");
//
//nudB
//
this.nudB.ForeColor = System.Drawing.Color.Blue;
this.nudB.Location = new System.Drawing.Point(210, 53);
this.nudB.Maximum = new decimal(new int[] {255, 0, 0, 0});
this.nudB.Name = "nudB";
this.nudB.Size = new System.Drawing.Size(45, 20);
this.nudB.TabIndex = 37;
this.nudB.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
this.DescToolTip.SetToolTip(this.nudB, "*LanneTecPaint_Blue");
//
//nudA
//
this.nudA.Location = new System.Drawing.Point(10, 53);
this.nudA.Maximum = new decimal(new int[] {255, 0, 0, 0});
this.nudA.Name = "nudA";
this.nudA.Size = new System.Drawing.Size(45, 20);
this.nudA.TabIndex = 34;
this.nudA.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
this.DescToolTip.SetToolTip(this.nudA, "*LanneTecPaint_Alpha");
this.nudA.Value = new decimal(new int[] {255, 0, 0, 0});
//
//nudR
//
this.nudR.ForeColor = System.Drawing.Color.Red;
this.nudR.Location = new System.Drawing.Point(100, 53);
this.nudR.Maximum = new decimal(new int[] {255, 0, 0, 0});
this.nudR.Name = "nudR";
this.nudR.Size = new System.Drawing.Size(45, 20);
this.nudR.TabIndex = 35;
this.nudR.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
this.DescToolTip.SetToolTip(this.nudR, "*LanneTecPaint_Red");
//
//lblColor28
//
this.lblColor28.BackColor = System.Drawing.Color.FromArgb(255, 128, 64);
this.lblColor28.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
this.lblColor28.Location = new System.Drawing.Point(240, 32);
this.lblColor28.Name = "lblColor28";
this.lblColor28.Size = new System.Drawing.Size(15, 15);
this.lblColor28.TabIndex = 29;
//
//lblColor14
//
this.lblColor14.BackColor = System.Drawing.Color.FromArgb(128, 64, 0);
this.lblColor14.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
this.lblColor14.Location = new System.Drawing.Point(240, 17);
this.lblColor14.Name = "lblColor14";
this.lblColor14.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
this.lblColor14.Size = new System.Drawing.Size(15, 15);
this.lblColor14.TabIndex = 28;
//
//lblColor27
//
this.lblColor27.BackColor = System.Drawing.Color.FromArgb(255, 0, 128);
this.lblColor27.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
this.lblColor27.Location = new System.Drawing.Point(225, 32);
this.lblColor27.Name = "lblColor27";
this.lblColor27.Size = new System.Drawing.Size(15, 15);
this.lblColor27.TabIndex = 27;
//
//lblColor13
//
this.lblColor13.BackColor = System.Drawing.Color.FromArgb(128, 0, 255);
this.lblColor13.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
this.lblColor13.Location = new System.Drawing.Point(225, 17);
this.lblColor13.Name = "lblColor13";
this.lblColor13.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
this.lblColor13.Size = new System.Drawing.Size(15, 15);
this.lblColor13.TabIndex = 26;
//
//lblColor26
//
this.lblColor26.BackColor = System.Drawing.Color.FromArgb(128, 128, 255);
this.lblColor26.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
this.lblColor26.Location = new System.Drawing.Point(210, 32);
this.lblColor26.Name = "lblColor26";
this.lblColor26.Size = new System.Drawing.Size(15, 15);
this.lblColor26.TabIndex = 25;
//
//lblColor12
//
this.lblColor12.BackColor = System.Drawing.Color.FromArgb(0, 64, 128);
this.lblColor12.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
this.lblColor12.Location = new System.Drawing.Point(210, 17);
this.lblColor12.Name = "lblColor12";
this.lblColor12.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
this.lblColor12.Size = new System.Drawing.Size(15, 15);
this.lblColor12.TabIndex = 24;
//
//lblColor25
//
this.lblColor25.BackColor = System.Drawing.Color.FromArgb(128, 255, 255);
this.lblColor25.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
this.lblColor25.Location = new System.Drawing.Point(195, 32);
this.lblColor25.Name = "lblColor25";
this.lblColor25.Size = new System.Drawing.Size(15, 15);
this.lblColor25.TabIndex = 23;
//
//lblColor11
//
this.lblColor11.BackColor = System.Drawing.Color.FromArgb(0, 128, 255);
this.lblColor11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
this.lblColor11.Location = new System.Drawing.Point(195, 17);
this.lblColor11.Name = "lblColor11";
this.lblColor11.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
this.lblColor11.Size = new System.Drawing.Size(15, 15);
this.lblColor11.TabIndex = 22;
//
//lblColor24
//
this.lblColor24.BackColor = System.Drawing.Color.FromArgb(0, 255, 128);
this.lblColor24.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
this.lblColor24.Location = new System.Drawing.Point(180, 32);
this.lblColor24.Name = "lblColor24";
this.lblColor24.Size = new System.Drawing.Size(15, 15);
this.lblColor24.TabIndex = 21;
//
//lblColor10
//
this.lblColor10.BackColor = System.Drawing.Color.FromArgb(0, 64, 64);
this.lblColor10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
this.lblColor10.Location = new System.Drawing.Point(180, 17);
this.lblColor10.Name = "lblColor10";
this.lblColor10.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
this.lblColor10.Size = new System.Drawing.Size(15, 15);
this.lblColor10.TabIndex = 20;
//
//lblColor23
//
this.lblColor23.BackColor = System.Drawing.Color.FromArgb(255, 255, 128);
this.lblColor23.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
this.lblColor23.Location = new System.Drawing.Point(165, 32);
this.lblColor23.Name = "lblColor23";
this.lblColor23.Size = new System.Drawing.Size(15, 15);
this.lblColor23.TabIndex = 19;
//
//lblColor9
//
this.lblColor9.BackColor = System.Drawing.Color.FromArgb(128, 128, 64);
this.lblColor9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
this.lblColor9.Location = new System.Drawing.Point(165, 17);
this.lblColor9.Name = "lblColor9";
this.lblColor9.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
this.lblColor9.Size = new System.Drawing.Size(15, 15);
this.lblColor9.TabIndex = 18;
//
//lblColor22
//
this.lblColor22.BackColor = System.Drawing.Color.Fuchsia;
this.lblColor22.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
this.lblColor22.Location = new System.Drawing.Point(150, 32);
this.lblColor22.Name = "lblColor22";
this.lblColor22.Size = new System.Drawing.Size(15, 15);
this.lblColor22.TabIndex = 17;
//
//lblColor8
//
this.lblColor8.BackColor = System.Drawing.Color.Purple;
this.lblColor8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
this.lblColor8.Location = new System.Drawing.Point(150, 17);
this.lblColor8.Name = "lblColor8";
this.lblColor8.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
this.lblColor8.Size = new System.Drawing.Size(15, 15);
this.lblColor8.TabIndex = 16;
//
//lblColor21
//
this.lblColor21.BackColor = System.Drawing.Color.Blue;
this.lblColor21.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
this.lblColor21.Location = new System.Drawing.Point(135, 32);
this.lblColor21.Name = "lblColor21";
this.lblColor21.Size = new System.Drawing.Size(15, 15);
this.lblColor21.TabIndex = 15;
//
//lblColor7
//
this.lblColor7.BackColor = System.Drawing.Color.Navy;
this.lblColor7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
this.lblColor7.Location = new System.Drawing.Point(135, 17);
this.lblColor7.Name = "lblColor7";
this.lblColor7.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
this.lblColor7.Size = new System.Drawing.Size(15, 15);
this.lblColor7.TabIndex = 14;
//
//lblColor20
//
this.lblColor20.BackColor = System.Drawing.Color.Cyan;
this.lblColor20.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
this.lblColor20.Location = new System.Drawing.Point(120, 32);
this.lblColor20.Name = "lblColor20";
this.lblColor20.Size = new System.Drawing.Size(15, 15);
this.lblColor20.TabIndex = 13;
//
//lblColor6
//
this.lblColor6.BackColor = System.Drawing.Color.Teal;
this.lblColor6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
this.lblColor6.Location = new System.Drawing.Point(120, 17);
this.lblColor6.Name = "lblColor6";
this.lblColor6.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
this.lblColor6.Size = new System.Drawing.Size(15, 15);
this.lblColor6.TabIndex = 12;
//
//lblColor19
//
this.lblColor19.BackColor = System.Drawing.Color.Lime;
this.lblColor19.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
this.lblColor19.Location = new System.Drawing.Point(105, 32);
this.lblColor19.Name = "lblColor19";
this.lblColor19.Size = new System.Drawing.Size(15, 15);
this.lblColor19.TabIndex = 11;
//
//lblColor5
//
this.lblColor5.BackColor = System.Drawing.Color.Green;
this.lblColor5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
this.lblColor5.Location = new System.Drawing.Point(105, 17);
this.lblColor5.Name = "lblColor5";
this.lblColor5.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
this.lblColor5.Size = new System.Drawing.Size(15, 15);
this.lblColor5.TabIndex = 10;
//
//lblColor18
//
this.lblColor18.BackColor = System.Drawing.Color.Yellow;
this.lblColor18.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
this.lblColor18.Location = new System.Drawing.Point(90, 32);
this.lblColor18.Name = "lblColor18";
this.lblColor18.Size = new System.Drawing.Size(15, 15);
this.lblColor18.TabIndex = 9;
//
//lblColor4
//
this.lblColor4.BackColor = System.Drawing.Color.Olive;
this.lblColor4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
this.lblColor4.Location = new System.Drawing.Point(90, 17);
this.lblColor4.Name = "lblColor4";
this.lblColor4.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
this.lblColor4.Size = new System.Drawing.Size(15, 15);
this.lblColor4.TabIndex = 8;
//
//lblColor17
//
this.lblColor17.BackColor = System.Drawing.Color.Red;
this.lblColor17.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
this.lblColor17.Location = new System.Drawing.Point(75, 32);
this.lblColor17.Name = "lblColor17";
this.lblColor17.Size = new System.Drawing.Size(15, 15);
this.lblColor17.TabIndex = 7;
//
//lblColor3
//
this.lblColor3.BackColor = System.Drawing.Color.Maroon;
this.lblColor3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
this.lblColor3.Location = new System.Drawing.Point(75, 17);
this.lblColor3.Name = "lblColor3";
this.lblColor3.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
this.lblColor3.Size = new System.Drawing.Size(15, 15);
this.lblColor3.TabIndex = 6;
//
//lblColor16
//
this.lblColor16.BackColor = System.Drawing.Color.Silver;
this.lblColor16.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
this.lblColor16.Location = new System.Drawing.Point(60, 32);
this.lblColor16.Name = "lblColor16";
this.lblColor16.Size = new System.Drawing.Size(15, 15);
this.lblColor16.TabIndex = 5;
//
//lblColor2
//
this.lblColor2.BackColor = System.Drawing.Color.Gray;
this.lblColor2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
this.lblColor2.Location = new System.Drawing.Point(60, 17);
this.lblColor2.Name = "lblColor2";
this.lblColor2.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
this.lblColor2.Size = new System.Drawing.Size(15, 15);
this.lblColor2.TabIndex = 4;
//
//lblColor15
//
this.lblColor15.BackColor = System.Drawing.Color.White;
this.lblColor15.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
this.lblColor15.Location = new System.Drawing.Point(45, 32);
this.lblColor15.Name = "lblColor15";
this.lblColor15.Size = new System.Drawing.Size(15, 15);
this.lblColor15.TabIndex = 3;
//
//lblColor1
//
this.lblColor1.BackColor = System.Drawing.Color.Black;
this.lblColor1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
this.lblColor1.Location = new System.Drawing.Point(45, 17);
this.lblColor1.Name = "lblColor1";
this.lblColor1.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
this.lblColor1.Size = new System.Drawing.Size(15, 15);
this.lblColor1.TabIndex = 2;
//
//lblPrimaryColor
//
this.lblPrimaryColor.BackColor = System.Drawing.Color.Black;
this.lblPrimaryColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
this.lblPrimaryColor.Location = new System.Drawing.Point(10, 17);
this.lblPrimaryColor.Name = "lblPrimaryColor";
this.lblPrimaryColor.Size = new System.Drawing.Size(20, 20);
this.lblPrimaryColor.TabIndex = 1;
//
//lblSecondaryColor
//
this.lblSecondaryColor.BackColor = System.Drawing.Color.White;
this.lblSecondaryColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
this.lblSecondaryColor.Location = new System.Drawing.Point(19, 27);
this.lblSecondaryColor.Name = "lblSecondaryColor";
this.lblSecondaryColor.Size = new System.Drawing.Size(20, 20);
this.lblSecondaryColor.TabIndex = 0;
//
//grpBorderFilling
//
this.grpBorderFilling.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
this.grpBorderFilling.Controls.Add(this.rdbFilling);
this.grpBorderFilling.Controls.Add(this.rdbBorderFilling);
this.grpBorderFilling.Controls.Add(this.rdbBorder);
this.grpBorderFilling.Enabled = false;
this.grpBorderFilling.Location = new System.Drawing.Point(366, 31);
this.grpBorderFilling.Name = "grpBorderFilling";
this.grpBorderFilling.Size = new System.Drawing.Size(164, 42);
this.grpBorderFilling.TabIndex = 41;
this.grpBorderFilling.TabStop = false;
this.grpBorderFilling.Text = "*frmPaint_grpRahmenFüllung";
//
//rdbFilling
//
this.rdbFilling.Image = (System.Drawing.Image)resources.GetObject("rdbFilling.Image");
this.rdbFilling.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
this.rdbFilling.Location = new System.Drawing.Point(113, 12);
this.rdbFilling.Name = "rdbFilling";
this.rdbFilling.Size = new System.Drawing.Size(50, 27);
this.rdbFilling.TabIndex = 2;
this.rdbFilling.UseVisualStyleBackColor = true;
//
//rdbBorderFilling
//
this.rdbBorderFilling.Image = global::ValvoTra.My.Resources.Resources.LanneTecPaint_FüllungRahmen;
this.rdbBorderFilling.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
this.rdbBorderFilling.Location = new System.Drawing.Point(60, 12);
this.rdbBorderFilling.Name = "rdbBorderFilling";
this.rdbBorderFilling.Size = new System.Drawing.Size(50, 27);
this.rdbBorderFilling.TabIndex = 1;
this.rdbBorderFilling.UseVisualStyleBackColor = true;
//
//rdbBorder
//
this.rdbBorder.Checked = true;
this.rdbBorder.Image = (System.Drawing.Image)resources.GetObject("rdbBorder.Image");
this.rdbBorder.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
this.rdbBorder.Location = new System.Drawing.Point(8, 12);
this.rdbBorder.Name = "rdbBorder";
this.rdbBorder.Size = new System.Drawing.Size(50, 27);
this.rdbBorder.TabIndex = 0;
this.rdbBorder.TabStop = true;
this.rdbBorder.UseVisualStyleBackColor = true;
//
//grpPenSize
//
this.grpPenSize.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
this.grpPenSize.Controls.Add(this.nudLineWidth);
this.grpPenSize.Location = new System.Drawing.Point(275, 31);
this.grpPenSize.Name = "grpPenSize";
this.grpPenSize.Size = new System.Drawing.Size(85, 42);
this.grpPenSize.TabIndex = 40;
this.grpPenSize.TabStop = false;
this.grpPenSize.Text = "*frmPaint_grpLineWidth";
//
//nudLineWidth
//
this.nudLineWidth.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
this.nudLineWidth.Location = new System.Drawing.Point(13, 16);
this.nudLineWidth.Maximum = new decimal(new int[] {10, 0, 0, 0});
this.nudLineWidth.Minimum = new decimal(new int[] {1, 0, 0, 0});
this.nudLineWidth.Name = "nudLineWidth";
this.nudLineWidth.Size = new System.Drawing.Size(62, 20);
this.nudLineWidth.TabIndex = 34;
this.nudLineWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
this.nudLineWidth.Value = new decimal(new int[] {1, 0, 0, 0});
//
//grpColorGradient
//
this.grpColorGradient.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
this.grpColorGradient.Controls.Add(this.cmbImageTexture);
this.grpColorGradient.Controls.Add(this.cmbTexture);
this.grpColorGradient.Controls.Add(this.rdbGradientNone);
this.grpColorGradient.Controls.Add(this.rdbGradientDiagonal2);
this.grpColorGradient.Controls.Add(this.rdbGradientDiagonal1);
this.grpColorGradient.Controls.Add(this.rdbGradientVertical);
this.grpColorGradient.Controls.Add(this.rdbGradientHorizontal);
this.grpColorGradient.Enabled = false;
this.grpColorGradient.Location = new System.Drawing.Point(275, 76);
this.grpColorGradient.Name = "grpColorGradient";
this.grpColorGradient.Size = new System.Drawing.Size(255, 39);
this.grpColorGradient.TabIndex = 42;
this.grpColorGradient.TabStop = false;
this.grpColorGradient.Text = "*frmPaint_grpColorGradient";
//
//rdbGradientNone
//
this.rdbGradientNone.AccessibleRole = System.Windows.Forms.AccessibleRole.None;
this.rdbGradientNone.AutoSize = true;
this.rdbGradientNone.Checked = true;
this.rdbGradientNone.Image = global::ValvoTra.My.Resources.Resources.Farbverlauf_kein;
this.rdbGradientNone.Location = new System.Drawing.Point(8, 15);
this.rdbGradientNone.Name = "rdbGradientNone";
this.rdbGradientNone.Size = new System.Drawing.Size(44, 20);
this.rdbGradientNone.TabIndex = 6;
this.rdbGradientNone.TabStop = true;
this.rdbGradientNone.UseVisualStyleBackColor = true;
this.rdbGradientNone.Visible = false;
//
//rdbGradientDiagonal2
//
this.rdbGradientDiagonal2.AccessibleRole = System.Windows.Forms.AccessibleRole.None;
this.rdbGradientDiagonal2.AutoSize = true;
this.rdbGradientDiagonal2.Image = global::ValvoTra.My.Resources.Resources.LanneTecPaint_Farbverlauf_diagonal2;
this.rdbGradientDiagonal2.Location = new System.Drawing.Point(208, 15);
this.rdbGradientDiagonal2.Name = "rdbGradientDiagonal2";
this.rdbGradientDiagonal2.Size = new System.Drawing.Size(44, 20);
this.rdbGradientDiagonal2.TabIndex = 3;
this.rdbGradientDiagonal2.UseVisualStyleBackColor = true;
this.rdbGradientDiagonal2.Visible = false;
//
//rdbGradientDiagonal1
//
this.rdbGradientDiagonal1.AutoSize = true;
this.rdbGradientDiagonal1.Image = global::ValvoTra.My.Resources.Resources.LanneTecPaint_Farbverlauf_diagonal1;
this.rdbGradientDiagonal1.Location = new System.Drawing.Point(158, 15);
this.rdbGradientDiagonal1.Name = "rdbGradientDiagonal1";
this.rdbGradientDiagonal1.Size = new System.Drawing.Size(44, 20);
this.rdbGradientDiagonal1.TabIndex = 2;
this.rdbGradientDiagonal1.UseVisualStyleBackColor = true;
this.rdbGradientDiagonal1.Visible = false;
//
//rdbGradientVertical
//
this.rdbGradientVertical.AutoSize = true;
this.rdbGradientVertical.Image = global::ValvoTra.My.Resources.Resources.LanneTecPaint_Farbverlauf_vertikal;
this.rdbGradientVertical.Location = new System.Drawing.Point(108, 15);
this.rdbGradientVertical.Name = "rdbGradientVertical";
this.rdbGradientVertical.Size = new System.Drawing.Size(44, 20);
this.rdbGradientVertical.TabIndex = 1;
this.rdbGradientVertical.UseVisualStyleBackColor = true;
this.rdbGradientVertical.Visible = false;
//
//rdbGradientHorizontal
//
this.rdbGradientHorizontal.AutoSize = true;
this.rdbGradientHorizontal.Image = global::ValvoTra.My.Resources.Resources.LanneTecPaint_Farbverlauf_horizontal;
this.rdbGradientHorizontal.Location = new System.Drawing.Point(58, 15);
this.rdbGradientHorizontal.Name = "rdbGradientHorizontal";
this.rdbGradientHorizontal.Size = new System.Drawing.Size(44, 20);
this.rdbGradientHorizontal.TabIndex = 0;
this.rdbGradientHorizontal.UseVisualStyleBackColor = true;
this.rdbGradientHorizontal.Visible = false;
//
//SelectionMenu
//
this.SelectionMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {this.CopyToolStripMenuItem, this.CutToolStripMenuItem, this.DeleteToolStripMenuItem, this.ToolStripSeparator6, this.HorizontalToolStripMenuItem, this.VertikalToolStripMenuItem, this.ToolStripSeparator7, this.RotateToolStripMenuItem});
this.SelectionMenu.Name = "SelectionMenu";
this.SelectionMenu.Size = new System.Drawing.Size(213, 148);
//
//CopyToolStripMenuItem
//
this.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem";
this.CopyToolStripMenuItem.Size = new System.Drawing.Size(212, 22);
this.CopyToolStripMenuItem.Text = "*Copy";
//
//CutToolStripMenuItem
//
this.CutToolStripMenuItem.Name = "CutToolStripMenuItem";
this.CutToolStripMenuItem.Size = new System.Drawing.Size(212, 22);
this.CutToolStripMenuItem.Text = "*Cut";
//
//DeleteToolStripMenuItem
//
this.DeleteToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._24_em_cross;
this.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem";
this.DeleteToolStripMenuItem.Size = new System.Drawing.Size(212, 22);
this.DeleteToolStripMenuItem.Text = "*Delete";
//
//ToolStripSeparator6
//
this.ToolStripSeparator6.Name = "ToolStripSeparator6";
this.ToolStripSeparator6.Size = new System.Drawing.Size(209, 6);
//
//HorizontalToolStripMenuItem
//
this.HorizontalToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16x16_0021_Horizontal_spiegeln_1;
this.HorizontalToolStripMenuItem.Name = "HorizontalToolStripMenuItem";
this.HorizontalToolStripMenuItem.Size = new System.Drawing.Size(212, 22);
this.HorizontalToolStripMenuItem.Text = "*Picture_Mirror_Horizontal";
//
//VertikalToolStripMenuItem
//
this.VertikalToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16x16_0020_Vertikal_spiegeln_1;
this.VertikalToolStripMenuItem.Name = "VertikalToolStripMenuItem";
this.VertikalToolStripMenuItem.Size = new System.Drawing.Size(212, 22);
this.VertikalToolStripMenuItem.Text = "*Picture_Mirror_Vertical";
//
//ToolStripSeparator7
//
this.ToolStripSeparator7.Name = "ToolStripSeparator7";
this.ToolStripSeparator7.Size = new System.Drawing.Size(209, 6);
//
//RotateToolStripMenuItem
//
this.RotateToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {this.Rotate90, this.Rotate180, this.Rotate270});
this.RotateToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources.rotate;
this.RotateToolStripMenuItem.Name = "RotateToolStripMenuItem";
this.RotateToolStripMenuItem.Size = new System.Drawing.Size(212, 22);
this.RotateToolStripMenuItem.Text = "*Rotate";
//
//Rotate90
//
this.Rotate90.Name = "Rotate90";
this.Rotate90.Size = new System.Drawing.Size(163, 22);
this.Rotate90.Text = "*Winkel90Grad";
//
//Rotate180
//
this.Rotate180.Name = "Rotate180";
this.Rotate180.Size = new System.Drawing.Size(163, 22);
this.Rotate180.Text = "*Winkel180Grad";
//
//Rotate270
//
this.Rotate270.Name = "Rotate270";
this.Rotate270.Size = new System.Drawing.Size(163, 22);
this.Rotate270.Text = "*Winkel270Grad";
//
//ImageMenu
//
this.ImageMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {this.PasteToolStripMenuItem1});
this.ImageMenu.Name = "ImageMenu";
this.ImageMenu.Size = new System.Drawing.Size(119, 26);
//
//PasteToolStripMenuItem1
//
this.PasteToolStripMenuItem1.Name = "PasteToolStripMenuItem1";
this.PasteToolStripMenuItem1.Size = new System.Drawing.Size(118, 22);
this.PasteToolStripMenuItem1.Text = "*Paste";
//
//tmrSelection
//
this.tmrSelection.Interval = 50;
//
//grpFont
//
this.grpFont.Controls.Add(this.chkDropShadow);
this.grpFont.Controls.Add(this.chkUnderlined);
this.grpFont.Controls.Add(this.chkItalic);
this.grpFont.Controls.Add(this.chkBold);
this.grpFont.Controls.Add(this.cmbFont);
this.grpFont.Enabled = false;
this.grpFont.Location = new System.Drawing.Point(536, 31);
this.grpFont.Name = "grpFont";
this.grpFont.Size = new System.Drawing.Size(169, 84);
this.grpFont.TabIndex = 43;
this.grpFont.TabStop = false;
this.grpFont.Text = "*frmPaint_grpFont";
//
//chkDropShadow
//
this.chkDropShadow.AutoSize = true;
this.chkDropShadow.Location = new System.Drawing.Point(100, 61);
this.chkDropShadow.Name = "chkDropShadow";
this.chkDropShadow.Size = new System.Drawing.Size(154, 17);
this.chkDropShadow.TabIndex = 4;
this.chkDropShadow.Text = "*frmPaint_chkDropShadow";
this.chkDropShadow.UseVisualStyleBackColor = true;
//
//chkUnderlined
//
this.chkUnderlined.AutoSize = true;
this.chkUnderlined.Location = new System.Drawing.Point(12, 61);
this.chkUnderlined.Name = "chkUnderlined";
this.chkUnderlined.Size = new System.Drawing.Size(143, 17);
this.chkUnderlined.TabIndex = 3;
this.chkUnderlined.Text = "*frmPaint_chkUnderlined";
this.chkUnderlined.UseVisualStyleBackColor = true;
//
//chkItalic
//
this.chkItalic.AutoSize = true;
this.chkItalic.Location = new System.Drawing.Point(100, 43);
this.chkItalic.Name = "chkItalic";
this.chkItalic.Size = new System.Drawing.Size(114, 17);
this.chkItalic.TabIndex = 2;
this.chkItalic.Text = "*frmPaint_chkItalic";
this.chkItalic.UseVisualStyleBackColor = true;
//
//chkBold
//
this.chkBold.AutoSize = true;
this.chkBold.Location = new System.Drawing.Point(12, 43);
this.chkBold.Name = "chkBold";
this.chkBold.Size = new System.Drawing.Size(113, 17);
this.chkBold.TabIndex = 1;
this.chkBold.Text = "*frmPaint_chkBold";
this.chkBold.UseVisualStyleBackColor = true;
//
//cmbFont
//
this.cmbFont.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
this.cmbFont.FormattingEnabled = true;
this.cmbFont.Location = new System.Drawing.Point(9, 15);
this.cmbFont.Name = "cmbFont";
this.cmbFont.Size = new System.Drawing.Size(154, 21);
this.cmbFont.TabIndex = 0;
//
//tlsPaintingTools
//
this.tlsPaintingTools.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
this.tlsPaintingTools.AutoSize = false;
this.tlsPaintingTools.Dock = System.Windows.Forms.DockStyle.None;
this.tlsPaintingTools.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
this.tlsPaintingTools.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {this.tlbPen, this.ToolStripSeparator2, this.tlbRectangleSelect, this.tlbFreeHandSelect, this.ToolStripSeparator5, this.tlbLine, this.tlbRectangle, this.tlbEllipse, this.tlbPolygon, this.ToolStripSeparator1, this.tlbText, this.tlbImageImport, this.tlbBucket, this.tlbReplaceColor, this.tlbPipette, this.ToolStripSeparator3, this.tlbRubber, this.tlbDiscard, this.tlbRedo, this.tlbUndo, this.ToolStripSeparator4, this.ToolStripSeparator8, this.tlbZoomNone, this.tlbZoom2X, this.tlbZoom4X});
this.tlsPaintingTools.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow;
this.tlsPaintingTools.Location = new System.Drawing.Point(0, 0);
this.tlsPaintingTools.Name = "tlsPaintingTools";
this.tlsPaintingTools.Size = new System.Drawing.Size(710, 25);
this.tlsPaintingTools.TabIndex = 39;
this.tlsPaintingTools.Text = "ToolStrip1";
//
//tlbPen
//
this.tlbPen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
this.tlbPen.Image = global::ValvoTra.My.Resources.Resources._20x20_Stift;
this.tlbPen.ImageTransparentColor = System.Drawing.Color.Magenta;
this.tlbPen.Name = "tlbPen";
this.tlbPen.Size = new System.Drawing.Size(23, 22);
this.tlbPen.Text = "ToolStripButton1";
this.tlbPen.ToolTipText = "*LanneTecPaint_Free";
//
//ToolStripSeparator2
//
this.ToolStripSeparator2.Name = "ToolStripSeparator2";
this.ToolStripSeparator2.Size = new System.Drawing.Size(6, 25);
//
//tlbRectangleSelect
//
this.tlbRectangleSelect.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
this.tlbRectangleSelect.Image = global::ValvoTra.My.Resources.Resources._20x20_Markieren_Rechteck;
this.tlbRectangleSelect.ImageTransparentColor = System.Drawing.Color.Magenta;
this.tlbRectangleSelect.Name = "tlbRectangleSelect";
this.tlbRectangleSelect.Size = new System.Drawing.Size(23, 22);
this.tlbRectangleSelect.Text = "ToolStripButton1";
this.tlbRectangleSelect.ToolTipText = "*LanneTecPaint_RectangleSelect";
//
//tlbFreeHandSelect
//
this.tlbFreeHandSelect.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
this.tlbFreeHandSelect.Image = global::ValvoTra.My.Resources.Resources._20x20_Markieren_Freihand;
this.tlbFreeHandSelect.ImageTransparentColor = System.Drawing.Color.Magenta;
this.tlbFreeHandSelect.Name = "tlbFreeHandSelect";
this.tlbFreeHandSelect.Size = new System.Drawing.Size(23, 22);
this.tlbFreeHandSelect.Text = "ToolStripButton1";
this.tlbFreeHandSelect.ToolTipText = "*LanneTecPaint_FreeHandSelect";
//
//ToolStripSeparator5
//
this.ToolStripSeparator5.Name = "ToolStripSeparator5";
this.ToolStripSeparator5.Size = new System.Drawing.Size(6, 25);
//
//tlbLine
//
this.tlbLine.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
this.tlbLine.Image = global::ValvoTra.My.Resources.Resources._16x16_0035_Zeichnen_Linie;
this.tlbLine.ImageTransparentColor = System.Drawing.Color.Magenta;
this.tlbLine.Name = "tlbLine";
this.tlbLine.Size = new System.Drawing.Size(23, 22);
this.tlbLine.Text = "ToolStripButton2";
this.tlbLine.ToolTipText = "*LanneTecPaint_Line";
//
//tlbRectangle
//
this.tlbRectangle.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
this.tlbRectangle.Image = global::ValvoTra.My.Resources.Resources._16x16_0034_Zeichnen_Rechteck;
this.tlbRectangle.ImageTransparentColor = System.Drawing.Color.Magenta;
this.tlbRectangle.Name = "tlbRectangle";
this.tlbRectangle.Size = new System.Drawing.Size(23, 22);
this.tlbRectangle.Text = "ToolStripButton3";
this.tlbRectangle.ToolTipText = "*LanneTecPaint_Rectangle";
//
//tlbEllipse
//
this.tlbEllipse.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
this.tlbEllipse.Image = global::ValvoTra.My.Resources.Resources._16x16_0033_Zeichnen_Kreis;
this.tlbEllipse.ImageTransparentColor = System.Drawing.Color.Magenta;
this.tlbEllipse.Name = "tlbEllipse";
this.tlbEllipse.Size = new System.Drawing.Size(23, 22);
this.tlbEllipse.Text = "ToolStripButton4";
this.tlbEllipse.ToolTipText = "*LanneTecPaint_Ellipse";
//
//tlbPolygon
//
this.tlbPolygon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
this.tlbPolygon.Image = global::ValvoTra.My.Resources.Resources._16x16_0032_Zeichnen_Freihand;
this.tlbPolygon.ImageTransparentColor = System.Drawing.Color.Magenta;
this.tlbPolygon.Name = "tlbPolygon";
this.tlbPolygon.Size = new System.Drawing.Size(23, 22);
this.tlbPolygon.Text = "*LanneTecPaint_Polygon";
//
//ToolStripSeparator1
//
this.ToolStripSeparator1.Name = "ToolStripSeparator1";
this.ToolStripSeparator1.Size = new System.Drawing.Size(6, 25);
//
//tlbText
//
this.tlbText.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
this.tlbText.Image = global::ValvoTra.My.Resources.Resources._16x16_0031_Zeichnen_Textfeld;
this.tlbText.ImageTransparentColor = System.Drawing.Color.Magenta;
this.tlbText.Name = "tlbText";
this.tlbText.Size = new System.Drawing.Size(23, 22);
this.tlbText.Text = "*LanneTecPaint_Text";
//
//tlbImageImport
//
this.tlbImageImport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
this.tlbImageImport.Image = global::ValvoTra.My.Resources.Resources._16x16_0027_Symbolbibliothek_1;
this.tlbImageImport.ImageTransparentColor = System.Drawing.Color.Magenta;
this.tlbImageImport.Name = "tlbImageImport";
this.tlbImageImport.Size = new System.Drawing.Size(23, 22);
this.tlbImageImport.Text = "*LanneTecPaint_ImageImport";
//
//tlbBucket
//
this.tlbBucket.AutoSize = false;
this.tlbBucket.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
this.tlbBucket.Image = global::ValvoTra.My.Resources.Resources._20x20_Farbfüller;
this.tlbBucket.ImageTransparentColor = System.Drawing.Color.Magenta;
this.tlbBucket.Name = "tlbBucket";
this.tlbBucket.Size = new System.Drawing.Size(20, 20);
this.tlbBucket.Text = "ToolStripButton5";
this.tlbBucket.ToolTipText = "*LanneTecPaint_Füller";
//
//tlbReplaceColor
//
this.tlbReplaceColor.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
this.tlbReplaceColor.Image = global::ValvoTra.My.Resources.Resources.Farbe_ersetzen;
this.tlbReplaceColor.ImageTransparentColor = System.Drawing.Color.Magenta;
this.tlbReplaceColor.Name = "tlbReplaceColor";
this.tlbReplaceColor.Size = new System.Drawing.Size(23, 22);
this.tlbReplaceColor.Text = "ToolStripButton1";
this.tlbReplaceColor.ToolTipText = "*LanneTecPaint_ReplaceColor";
//
//tlbPipette
//
this.tlbPipette.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
this.tlbPipette.Image = global::ValvoTra.My.Resources.Resources._20x20_Pipette;
this.tlbPipette.ImageTransparentColor = System.Drawing.Color.Magenta;
this.tlbPipette.Name = "tlbPipette";
this.tlbPipette.Size = new System.Drawing.Size(23, 22);
this.tlbPipette.Text = "ToolStripButton1";
this.tlbPipette.ToolTipText = "*LanneTecPaint_Pipette";
//
//ToolStripSeparator3
//
this.ToolStripSeparator3.Name = "ToolStripSeparator3";
this.ToolStripSeparator3.Size = new System.Drawing.Size(6, 25);
//
//tlbRubber
//
this.tlbRubber.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
this.tlbRubber.Image = global::ValvoTra.My.Resources.Resources._20x20_Radiergummi;
this.tlbRubber.ImageTransparentColor = System.Drawing.Color.Magenta;
this.tlbRubber.Name = "tlbRubber";
this.tlbRubber.Size = new System.Drawing.Size(23, 22);
this.tlbRubber.Text = "ToolStripButton6";
this.tlbRubber.ToolTipText = "*LanneTecPaint_Rubber";
//
//tlbDiscard
//
this.tlbDiscard.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
this.tlbDiscard.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
this.tlbDiscard.Image = global::ValvoTra.My.Resources.Resources.Delete;
this.tlbDiscard.ImageTransparentColor = System.Drawing.Color.Magenta;
this.tlbDiscard.Name = "tlbDiscard";
this.tlbDiscard.Size = new System.Drawing.Size(23, 22);
this.tlbDiscard.Text = "*LanneTecPaint_Discard";
//
//tlbRedo
//
this.tlbRedo.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
this.tlbRedo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
this.tlbRedo.Enabled = false;
this.tlbRedo.Image = global::ValvoTra.My.Resources.Resources._20x20_Redo;
this.tlbRedo.ImageTransparentColor = System.Drawing.Color.Magenta;
this.tlbRedo.Name = "tlbRedo";
this.tlbRedo.Size = new System.Drawing.Size(23, 22);
this.tlbRedo.Text = "ToolStripButton9";
this.tlbRedo.ToolTipText = "*LanneTecPaint_Redo";
//
//tlbUndo
//
this.tlbUndo.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
this.tlbUndo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
this.tlbUndo.Enabled = false;
this.tlbUndo.Image = global::ValvoTra.My.Resources.Resources._20x20_Undo;
this.tlbUndo.ImageTransparentColor = System.Drawing.Color.Magenta;
this.tlbUndo.Name = "tlbUndo";
this.tlbUndo.Size = new System.Drawing.Size(23, 22);
this.tlbUndo.Text = "ToolStripButton8";
this.tlbUndo.ToolTipText = "*LanneTecPaint_Undo";
//
//ToolStripSeparator4
//
this.ToolStripSeparator4.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
this.ToolStripSeparator4.Name = "ToolStripSeparator4";
this.ToolStripSeparator4.Size = new System.Drawing.Size(6, 25);
//
//ToolStripSeparator8
//
this.ToolStripSeparator8.Name = "ToolStripSeparator8";
this.ToolStripSeparator8.Size = new System.Drawing.Size(6, 25);
//
//tlbZoomNone
//
this.tlbZoomNone.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
this.tlbZoomNone.Image = global::ValvoTra.My.Resources.Resources._20x20_Zoom1x;
this.tlbZoomNone.ImageTransparentColor = System.Drawing.Color.Magenta;
this.tlbZoomNone.Name = "tlbZoomNone";
this.tlbZoomNone.Size = new System.Drawing.Size(23, 22);
this.tlbZoomNone.Text = "ToolStripButton1";
this.tlbZoomNone.ToolTipText = "*LanneTecPaint_ZoomNone";
//
//tlbZoom2X
//
this.tlbZoom2X.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
this.tlbZoom2X.Image = global::ValvoTra.My.Resources.Resources._20x20_Zoom2x;
this.tlbZoom2X.ImageTransparentColor = System.Drawing.Color.Magenta;
this.tlbZoom2X.Name = "tlbZoom2X";
this.tlbZoom2X.Size = new System.Drawing.Size(23, 22);
this.tlbZoom2X.Text = "ToolStripButton2";
this.tlbZoom2X.ToolTipText = "*LanneTecPaint_Zoom2X";
//
//tlbZoom4X
//
this.tlbZoom4X.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
this.tlbZoom4X.Image = global::ValvoTra.My.Resources.Resources._20x20_Zoom4x;
this.tlbZoom4X.ImageTransparentColor = System.Drawing.Color.Magenta;
this.tlbZoom4X.Name = "tlbZoom4X";
this.tlbZoom4X.Size = new System.Drawing.Size(23, 22);
this.tlbZoom4X.Text = "ToolStripButton3";
this.tlbZoom4X.ToolTipText = "*LanneTecPaint_Zoom4X";
//
//cmbImageTexture
//
this.cmbImageTexture.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
this.cmbImageTexture.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
this.cmbImageTexture.ImageList = null;
this.cmbImageTexture.Location = new System.Drawing.Point(134, 12);
this.cmbImageTexture.Name = "cmbImageTexture";
this.cmbImageTexture.Size = new System.Drawing.Size(113, 21);
this.cmbImageTexture.TabIndex = 9;
//
//cmbTexture
//
this.cmbTexture.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
this.cmbTexture.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
this.cmbTexture.ImageList = null;
this.cmbTexture.Location = new System.Drawing.Point(13, 12);
this.cmbTexture.Name = "cmbTexture";
this.cmbTexture.Size = new System.Drawing.Size(115, 21);
this.cmbTexture.TabIndex = 8;
//
//frmLanneTecPaint
//
this.AutoScroll = true;
this.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
this.ClientSize = new System.Drawing.Size(711, 121);
this.Controls.Add(this.grpColorSelection);
this.Controls.Add(this.tlsPaintingTools);
this.Controls.Add(this.grpFont);
this.Controls.Add(this.grpBorderFilling);
this.Controls.Add(this.grpPenSize);
this.Controls.Add(this.grpColorGradient);
this.DockAreas = ((WeifenLuo.WinFormsUI.Docking.DockAreas)(((((WeifenLuo.WinFormsUI.Docking.DockAreas.Float | WeifenLuo.WinFormsUI.Docking.DockAreas.DockLeft) | WeifenLuo.WinFormsUI.Docking.DockAreas.DockRight) | WeifenLuo.WinFormsUI.Docking.DockAreas.DockTop) | WeifenLuo.WinFormsUI.Docking.DockAreas.DockBottom)));
this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow;
this.KeyPreview = true;
this.Name = "frmLanneTecPaint";
this.Opacity = 0.5;
this.ShowInTaskbar = false;
this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
this.TabText = "*Picture_Edit";
this.Text = "*Picture_Edit";
this.grpColorSelection.ResumeLayout(false);
((System.ComponentModel.ISupportInitialize)this.nudG).EndInit();
((System.ComponentModel.ISupportInitialize)this.nudB).EndInit();
((System.ComponentModel.ISupportInitialize)this.nudA).EndInit();
((System.ComponentModel.ISupportInitialize)this.nudR).EndInit();
this.grpBorderFilling.ResumeLayout(false);
this.grpPenSize.ResumeLayout(false);
((System.ComponentModel.ISupportInitialize)this.nudLineWidth).EndInit();
this.grpColorGradient.ResumeLayout(false);
this.grpColorGradient.PerformLayout();
this.SelectionMenu.ResumeLayout(false);
this.ImageMenu.ResumeLayout(false);
this.grpFont.ResumeLayout(false);
this.grpFont.PerformLayout();
this.tlsPaintingTools.ResumeLayout(false);
this.tlsPaintingTools.PerformLayout();
ResumeLayout(false);
}
}
}
