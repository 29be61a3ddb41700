using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public class frmGestures : Form
    {
        private IContainer components;

        // Form overrides dispose to clean up the component list.
        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components is not null)
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.
        // Do not modify it using the code editor.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.SplitContainer1 = new SplitContainer();
            this.grpPictures = new GroupBox();
            this.lstPictures = new ListBox();
            this.grpGestures = new GroupBox();
            this.pnlGestures = new Panel();
            this.chkRotate = new CheckBox();
            this.chkZoom = new CheckBox();
            this.chkPanBottom = new CheckBox();
            this.chkPanTop = new CheckBox();
            this.chkPanRight = new CheckBox();
            this.chkPanLeft = new CheckBox();
            this.grpPanTop = new GroupBox();
            this.lblPanTop = new Label();
            this.cmbPanTop = new ComboBox();
            this.rdbPanTopPV = new RadioButton();
            this.rdbPanTopPic = new RadioButton();
            this.grpRotate = new GroupBox();
            this.lblRotate = new Label();
            this.cmbRotate = new ComboBox();
            this.rdbRotatePV = new RadioButton();
            this.rdbRotatePic = new RadioButton();
            this.grpZoom = new GroupBox();
            this.lblZoom = new Label();
            this.cmbZoom = new ComboBox();
            this.rdbZoomPV = new RadioButton();
            this.rdbZoomPic = new RadioButton();
            this.grpPanRight = new GroupBox();
            this.lblPanRight = new Label();
            this.cmbPanRight = new ComboBox();
            this.rdbPanRightPV = new RadioButton();
            this.rdbPanRightPic = new RadioButton();
            this.grpPanBottom = new GroupBox();
            this.lblPanBottom = new Label();
            this.rdbPanBottomPV = new RadioButton();
            this.rdbPanBottomPic = new RadioButton();
            this.cmbPanBottom = new ComboBox();
            this.grpPanLeft = new GroupBox();
            this.lblPanLeft = new Label();
            this.cmbPanLeft = new ComboBox();
            this.rdbPanLeftPV = new RadioButton();
            this.rdbPanLeftPic = new RadioButton();
            this.picRotate = new PictureBox();
            this.picZoom = new PictureBox();
            this.picPanBottom = new PictureBox();
            this.picPanTop = new PictureBox();
            this.picPanRight = new PictureBox();
            this.picPanLeft = new PictureBox();
            this.btnCancel = new Button();
            this.btnOK = new Button();
            SplitContainer1.Panel1.SuspendLayout();
            SplitContainer1.Panel2.SuspendLayout();
            SplitContainer1.SuspendLayout();
            grpPictures.SuspendLayout();
            grpGestures.SuspendLayout();
            pnlGestures.SuspendLayout();
            grpPanTop.SuspendLayout();
            grpRotate.SuspendLayout();
            grpZoom.SuspendLayout();
            grpPanRight.SuspendLayout();
            grpPanBottom.SuspendLayout();
            grpPanLeft.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)picRotate).BeginInit();
            ((System.ComponentModel.ISupportInitialize)picZoom).BeginInit();
            ((System.ComponentModel.ISupportInitialize)picPanBottom).BeginInit();
            ((System.ComponentModel.ISupportInitialize)picPanTop).BeginInit();
            ((System.ComponentModel.ISupportInitialize)picPanRight).BeginInit();
            ((System.ComponentModel.ISupportInitialize)picPanLeft).BeginInit();
            SuspendLayout();
            // 
            // SplitContainer1
            // 
            this.SplitContainer1.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.SplitContainer1.Location = new Point(0, 0);
            this.SplitContainer1.Name = "SplitContainer1";
            // 
            // SplitContainer1.Panel1
            // 
            this.SplitContainer1.Panel1.Controls.Add(this.grpPictures);
            // 
            // SplitContainer1.Panel2
            // 
            this.SplitContainer1.Panel2.Controls.Add(this.grpGestures);
            this.SplitContainer1.Size = new Size(695, 502);
            this.SplitContainer1.SplitterDistance = 244;
            this.SplitContainer1.TabIndex = 0;
            // 
            // grpPictures
            // 
            this.grpPictures.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.grpPictures.Controls.Add(this.lstPictures);
            this.grpPictures.Location = new Point(12, 9);
            this.grpPictures.Name = "grpPictures";
            this.grpPictures.Size = new Size(229, 490);
            this.grpPictures.TabIndex = 2;
            this.grpPictures.TabStop = false;
            this.grpPictures.Text = "*frmGestures_grpPictures";
            // 
            // lstPictures
            // 
            this.lstPictures.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.lstPictures.FormattingEnabled = true;
            this.lstPictures.Location = new Point(10, 19);
            this.lstPictures.Name = "lstPictures";
            this.lstPictures.Size = new Size(213, 459);
            this.lstPictures.TabIndex = 0;
            // 
            // grpGestures
            // 
            this.grpGestures.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.grpGestures.Controls.Add(this.pnlGestures);
            this.grpGestures.Enabled = false;
            this.grpGestures.Location = new Point(3, 9);
            this.grpGestures.Name = "grpGestures";
            this.grpGestures.Size = new Size(432, 490);
            this.grpGestures.TabIndex = 4;
            this.grpGestures.TabStop = false;
            this.grpGestures.Text = "*frmGestures_grpGestures";
            // 
            // pnlGestures
            // 
            this.pnlGestures.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.pnlGestures.AutoScroll = true;
            this.pnlGestures.Controls.Add(this.chkRotate);
            this.pnlGestures.Controls.Add(this.chkZoom);
            this.pnlGestures.Controls.Add(this.chkPanBottom);
            this.pnlGestures.Controls.Add(this.chkPanTop);
            this.pnlGestures.Controls.Add(this.chkPanRight);
            this.pnlGestures.Controls.Add(this.chkPanLeft);
            this.pnlGestures.Controls.Add(this.grpPanTop);
            this.pnlGestures.Controls.Add(this.grpRotate);
            this.pnlGestures.Controls.Add(this.grpZoom);
            this.pnlGestures.Controls.Add(this.grpPanRight);
            this.pnlGestures.Controls.Add(this.grpPanBottom);
            this.pnlGestures.Controls.Add(this.grpPanLeft);
            this.pnlGestures.Controls.Add(this.picRotate);
            this.pnlGestures.Controls.Add(this.picZoom);
            this.pnlGestures.Controls.Add(this.picPanBottom);
            this.pnlGestures.Controls.Add(this.picPanTop);
            this.pnlGestures.Controls.Add(this.picPanRight);
            this.pnlGestures.Controls.Add(this.picPanLeft);
            this.pnlGestures.Location = new Point(6, 19);
            this.pnlGestures.Name = "pnlGestures";
            this.pnlGestures.Size = new Size(420, 465);
            this.pnlGestures.TabIndex = 15;
            // 
            // chkRotate
            // 
            this.chkRotate.AutoSize = true;
            this.chkRotate.Location = new Point(63, 382);
            this.chkRotate.Name = "chkRotate";
            this.chkRotate.Size = new Size(15, 14);
            this.chkRotate.TabIndex = 26;
            this.chkRotate.TextImageRelation = TextImageRelation.ImageBeforeText;
            this.chkRotate.UseVisualStyleBackColor = true;
            // 
            // chkZoom
            // 
            this.chkZoom.AutoSize = true;
            this.chkZoom.Location = new Point(63, 306);
            this.chkZoom.Name = "chkZoom";
            this.chkZoom.Size = new Size(15, 14);
            this.chkZoom.TabIndex = 21;
            this.chkZoom.TextImageRelation = TextImageRelation.ImageBeforeText;
            this.chkZoom.UseVisualStyleBackColor = true;
            // 
            // chkPanBottom
            // 
            this.chkPanBottom.AutoSize = true;
            this.chkPanBottom.Location = new Point(63, 230);
            this.chkPanBottom.Name = "chkPanBottom";
            this.chkPanBottom.Size = new Size(15, 14);
            this.chkPanBottom.TabIndex = 16;
            this.chkPanBottom.TextImageRelation = TextImageRelation.ImageBeforeText;
            this.chkPanBottom.UseVisualStyleBackColor = true;
            // 
            // chkPanTop
            // 
            this.chkPanTop.AutoSize = true;
            this.chkPanTop.Location = new Point(63, 154);
            this.chkPanTop.Name = "chkPanTop";
            this.chkPanTop.Size = new Size(15, 14);
            this.chkPanTop.TabIndex = 11;
            this.chkPanTop.TextImageRelation = TextImageRelation.ImageBeforeText;
            this.chkPanTop.UseVisualStyleBackColor = true;
            // 
            // chkPanRight
            // 
            this.chkPanRight.AutoSize = true;
            this.chkPanRight.Location = new Point(63, 78);
            this.chkPanRight.Name = "chkPanRight";
            this.chkPanRight.Size = new Size(15, 14);
            this.chkPanRight.TabIndex = 6;
            this.chkPanRight.TextImageRelation = TextImageRelation.ImageBeforeText;
            this.chkPanRight.UseVisualStyleBackColor = true;
            // 
            // chkPanLeft
            // 
            this.chkPanLeft.AutoSize = true;
            this.chkPanLeft.Location = new Point(63, 2);
            this.chkPanLeft.Name = "chkPanLeft";
            this.chkPanLeft.Size = new Size(15, 14);
            this.chkPanLeft.TabIndex = 1;
            this.chkPanLeft.TextImageRelation = TextImageRelation.ImageBeforeText;
            this.chkPanLeft.UseVisualStyleBackColor = true;
            // 
            // grpPanTop
            // 
            this.grpPanTop.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.grpPanTop.Controls.Add(this.lblPanTop);
            this.grpPanTop.Controls.Add(this.cmbPanTop);
            this.grpPanTop.Controls.Add(this.rdbPanTopPV);
            this.grpPanTop.Controls.Add(this.rdbPanTopPic);
            this.grpPanTop.Enabled = false;
            this.grpPanTop.Location = new Point(57, 155);
            this.grpPanTop.Name = "grpPanTop";
            this.grpPanTop.Size = new Size(360, 70);
            this.grpPanTop.TabIndex = 30;
            this.grpPanTop.TabStop = false;
            // 
            // lblPanTop
            // 
            this.lblPanTop.Location = new Point(117, 39);
            this.lblPanTop.Name = "lblPanTop";
            this.lblPanTop.Size = new Size(90, 23);
            this.lblPanTop.TabIndex = 15;
            this.lblPanTop.Text = "0/0/0/0";
            this.lblPanTop.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // cmbPanTop
            // 
            this.cmbPanTop.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.cmbPanTop.DropDownHeight = 500;
            this.cmbPanTop.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cmbPanTop.FormattingEnabled = true;
            this.cmbPanTop.IntegralHeight = false;
            this.cmbPanTop.Location = new Point(117, 15);
            this.cmbPanTop.Name = "cmbPanTop";
            this.cmbPanTop.Size = new Size(232, 21);
            this.cmbPanTop.TabIndex = 13;
            // 
            // rdbPanTopPV
            // 
            this.rdbPanTopPV.Location = new Point(16, 42);
            this.rdbPanTopPV.Name = "rdbPanTopPV";
            this.rdbPanTopPV.Size = new Size(99, 17);
            this.rdbPanTopPV.TabIndex = 14;
            this.rdbPanTopPV.TabStop = true;
            this.rdbPanTopPV.Text = "*frmGestures_PVSelection";
            this.rdbPanTopPV.UseVisualStyleBackColor = true;
            // 
            // rdbPanTopPic
            // 
            this.rdbPanTopPic.Checked = true;
            this.rdbPanTopPic.Location = new Point(16, 19);
            this.rdbPanTopPic.Name = "rdbPanTopPic";
            this.rdbPanTopPic.Size = new Size(99, 17);
            this.rdbPanTopPic.TabIndex = 12;
            this.rdbPanTopPic.TabStop = true;
            this.rdbPanTopPic.Text = "*frmGestures_PictureSelection";
            this.rdbPanTopPic.UseVisualStyleBackColor = true;
            // 
            // grpRotate
            // 
            this.grpRotate.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.grpRotate.Controls.Add(this.lblRotate);
            this.grpRotate.Controls.Add(this.cmbRotate);
            this.grpRotate.Controls.Add(this.rdbRotatePV);
            this.grpRotate.Controls.Add(this.rdbRotatePic);
            this.grpRotate.Enabled = false;
            this.grpRotate.Location = new Point(57, 383);
            this.grpRotate.Name = "grpRotate";
            this.grpRotate.Size = new Size(360, 70);
            this.grpRotate.TabIndex = 36;
            this.grpRotate.TabStop = false;
            // 
            // lblRotate
            // 
            this.lblRotate.BackColor = Color.FromArgb(230, 230, 230);
            this.lblRotate.Location = new Point(117, 39);
            this.lblRotate.Name = "lblRotate";
            this.lblRotate.Size = new Size(90, 23);
            this.lblRotate.TabIndex = 30;
            this.lblRotate.Text = "0/0/0/0";
            this.lblRotate.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // cmbRotate
            // 
            this.cmbRotate.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.cmbRotate.DropDownHeight = 500;
            this.cmbRotate.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cmbRotate.FormattingEnabled = true;
            this.cmbRotate.IntegralHeight = false;
            this.cmbRotate.Location = new Point(117, 15);
            this.cmbRotate.Name = "cmbRotate";
            this.cmbRotate.Size = new Size(232, 21);
            this.cmbRotate.TabIndex = 28;
            // 
            // rdbRotatePV
            // 
            this.rdbRotatePV.Location = new Point(16, 42);
            this.rdbRotatePV.Name = "rdbRotatePV";
            this.rdbRotatePV.Size = new Size(99, 17);
            this.rdbRotatePV.TabIndex = 29;
            this.rdbRotatePV.TabStop = true;
            this.rdbRotatePV.Text = "*frmGestures_PVSelection";
            this.rdbRotatePV.UseVisualStyleBackColor = true;
            // 
            // rdbRotatePic
            // 
            this.rdbRotatePic.Checked = true;
            this.rdbRotatePic.Location = new Point(16, 19);
            this.rdbRotatePic.Name = "rdbRotatePic";
            this.rdbRotatePic.Size = new Size(99, 17);
            this.rdbRotatePic.TabIndex = 27;
            this.rdbRotatePic.TabStop = true;
            this.rdbRotatePic.Text = "*frmGestures_PictureSelection";
            this.rdbRotatePic.UseVisualStyleBackColor = true;
            // 
            // grpZoom
            // 
            this.grpZoom.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.grpZoom.Controls.Add(this.lblZoom);
            this.grpZoom.Controls.Add(this.cmbZoom);
            this.grpZoom.Controls.Add(this.rdbZoomPV);
            this.grpZoom.Controls.Add(this.rdbZoomPic);
            this.grpZoom.Enabled = false;
            this.grpZoom.Location = new Point(57, 307);
            this.grpZoom.Name = "grpZoom";
            this.grpZoom.Size = new Size(360, 70);
            this.grpZoom.TabIndex = 34;
            this.grpZoom.TabStop = false;
            // 
            // lblZoom
            // 
            this.lblZoom.Location = new Point(117, 39);
            this.lblZoom.Name = "lblZoom";
            this.lblZoom.Size = new Size(90, 23);
            this.lblZoom.TabIndex = 25;
            this.lblZoom.Text = "0/0/0/0";
            this.lblZoom.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // cmbZoom
            // 
            this.cmbZoom.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.cmbZoom.DropDownHeight = 500;
            this.cmbZoom.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cmbZoom.FormattingEnabled = true;
            this.cmbZoom.IntegralHeight = false;
            this.cmbZoom.Location = new Point(117, 15);
            this.cmbZoom.Name = "cmbZoom";
            this.cmbZoom.Size = new Size(232, 21);
            this.cmbZoom.TabIndex = 23;
            // 
            // rdbZoomPV
            // 
            this.rdbZoomPV.Location = new Point(16, 42);
            this.rdbZoomPV.Name = "rdbZoomPV";
            this.rdbZoomPV.Size = new Size(99, 17);
            this.rdbZoomPV.TabIndex = 24;
            this.rdbZoomPV.TabStop = true;
            this.rdbZoomPV.Text = "*frmGestures_PVSelection";
            this.rdbZoomPV.UseVisualStyleBackColor = true;
            // 
            // rdbZoomPic
            // 
            this.rdbZoomPic.Checked = true;
            this.rdbZoomPic.Location = new Point(16, 19);
            this.rdbZoomPic.Name = "rdbZoomPic";
            this.rdbZoomPic.Size = new Size(99, 17);
            this.rdbZoomPic.TabIndex = 22;
            this.rdbZoomPic.TabStop = true;
            this.rdbZoomPic.Text = "*frmGestures_PictureSelection";
            this.rdbZoomPic.UseVisualStyleBackColor = true;
            // 
            // grpPanRight
            // 
            this.grpPanRight.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.grpPanRight.Controls.Add(this.lblPanRight);
            this.grpPanRight.Controls.Add(this.cmbPanRight);
            this.grpPanRight.Controls.Add(this.rdbPanRightPV);
            this.grpPanRight.Controls.Add(this.rdbPanRightPic);
            this.grpPanRight.Enabled = false;
            this.grpPanRight.Location = new Point(57, 79);
            this.grpPanRight.Name = "grpPanRight";
            this.grpPanRight.Size = new Size(360, 70);
            this.grpPanRight.TabIndex = 28;
            this.grpPanRight.TabStop = false;
            // 
            // lblPanRight
            // 
            this.lblPanRight.Location = new Point(117, 39);
            this.lblPanRight.Name = "lblPanRight";
            this.lblPanRight.Size = new Size(90, 23);
            this.lblPanRight.TabIndex = 10;
            this.lblPanRight.Text = "0/0/0/0";
            this.lblPanRight.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // cmbPanRight
            // 
            this.cmbPanRight.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.cmbPanRight.DropDownHeight = 500;
            this.cmbPanRight.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cmbPanRight.FormattingEnabled = true;
            this.cmbPanRight.IntegralHeight = false;
            this.cmbPanRight.Location = new Point(117, 15);
            this.cmbPanRight.Name = "cmbPanRight";
            this.cmbPanRight.Size = new Size(232, 21);
            this.cmbPanRight.TabIndex = 8;
            // 
            // rdbPanRightPV
            // 
            this.rdbPanRightPV.Location = new Point(16, 42);
            this.rdbPanRightPV.Name = "rdbPanRightPV";
            this.rdbPanRightPV.Size = new Size(99, 17);
            this.rdbPanRightPV.TabIndex = 9;
            this.rdbPanRightPV.TabStop = true;
            this.rdbPanRightPV.Text = "*frmGestures_PVSelection";
            this.rdbPanRightPV.UseVisualStyleBackColor = true;
            // 
            // rdbPanRightPic
            // 
            this.rdbPanRightPic.Checked = true;
            this.rdbPanRightPic.Location = new Point(16, 19);
            this.rdbPanRightPic.Name = "rdbPanRightPic";
            this.rdbPanRightPic.Size = new Size(99, 17);
            this.rdbPanRightPic.TabIndex = 7;
            this.rdbPanRightPic.TabStop = true;
            this.rdbPanRightPic.Text = "*frmGestures_PictureSelection";
            this.rdbPanRightPic.UseVisualStyleBackColor = true;
            // 
            // grpPanBottom
            // 
            this.grpPanBottom.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.grpPanBottom.Controls.Add(this.lblPanBottom);
            this.grpPanBottom.Controls.Add(this.rdbPanBottomPV);
            this.grpPanBottom.Controls.Add(this.rdbPanBottomPic);
            this.grpPanBottom.Controls.Add(this.cmbPanBottom);
            this.grpPanBottom.Enabled = false;
            this.grpPanBottom.Location = new Point(57, 231);
            this.grpPanBottom.Name = "grpPanBottom";
            this.grpPanBottom.Size = new Size(360, 70);
            this.grpPanBottom.TabIndex = 32;
            this.grpPanBottom.TabStop = false;
            // 
            // lblPanBottom
            // 
            this.lblPanBottom.Location = new Point(117, 39);
            this.lblPanBottom.Name = "lblPanBottom";
            this.lblPanBottom.Size = new Size(90, 23);
            this.lblPanBottom.TabIndex = 20;
            this.lblPanBottom.Text = "0/0/0/0";
            this.lblPanBottom.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // rdbPanBottomPV
            // 
            this.rdbPanBottomPV.Location = new Point(16, 42);
            this.rdbPanBottomPV.Name = "rdbPanBottomPV";
            this.rdbPanBottomPV.Size = new Size(99, 17);
            this.rdbPanBottomPV.TabIndex = 19;
            this.rdbPanBottomPV.TabStop = true;
            this.rdbPanBottomPV.Text = "*frmGestures_PVSelection";
            this.rdbPanBottomPV.UseVisualStyleBackColor = true;
            // 
            // rdbPanBottomPic
            // 
            this.rdbPanBottomPic.Checked = true;
            this.rdbPanBottomPic.Location = new Point(16, 19);
            this.rdbPanBottomPic.Name = "rdbPanBottomPic";
            this.rdbPanBottomPic.Size = new Size(99, 17);
            this.rdbPanBottomPic.TabIndex = 17;
            this.rdbPanBottomPic.TabStop = true;
            this.rdbPanBottomPic.Text = "*frmGestures_PictureSelection";
            this.rdbPanBottomPic.UseVisualStyleBackColor = true;
            // 
            // cmbPanBottom
            // 
            this.cmbPanBottom.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.cmbPanBottom.DropDownHeight = 500;
            this.cmbPanBottom.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cmbPanBottom.FormattingEnabled = true;
            this.cmbPanBottom.IntegralHeight = false;
            this.cmbPanBottom.Location = new Point(117, 15);
            this.cmbPanBottom.Name = "cmbPanBottom";
            this.cmbPanBottom.Size = new Size(232, 21);
            this.cmbPanBottom.TabIndex = 18;
            // 
            // grpPanLeft
            // 
            this.grpPanLeft.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.grpPanLeft.Controls.Add(this.lblPanLeft);
            this.grpPanLeft.Controls.Add(this.cmbPanLeft);
            this.grpPanLeft.Controls.Add(this.rdbPanLeftPV);
            this.grpPanLeft.Controls.Add(this.rdbPanLeftPic);
            this.grpPanLeft.Enabled = false;
            this.grpPanLeft.Location = new Point(57, 3);
            this.grpPanLeft.Name = "grpPanLeft";
            this.grpPanLeft.Size = new Size(360, 70);
            this.grpPanLeft.TabIndex = 26;
            this.grpPanLeft.TabStop = false;
            // 
            // lblPanLeft
            // 
            this.lblPanLeft.BackColor = Color.FromArgb(222, 222, 222);
            this.lblPanLeft.Location = new Point(117, 39);
            this.lblPanLeft.Name = "lblPanLeft";
            this.lblPanLeft.Size = new Size(90, 23);
            this.lblPanLeft.TabIndex = 5;
            this.lblPanLeft.Text = "0/0/0/0";
            this.lblPanLeft.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // cmbPanLeft
            // 
            this.cmbPanLeft.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.cmbPanLeft.DropDownHeight = 500;
            this.cmbPanLeft.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cmbPanLeft.FormattingEnabled = true;
            this.cmbPanLeft.IntegralHeight = false;
            this.cmbPanLeft.Location = new Point(117, 15);
            this.cmbPanLeft.Name = "cmbPanLeft";
            this.cmbPanLeft.Size = new Size(232, 21);
            this.cmbPanLeft.TabIndex = 3;
            // 
            // rdbPanLeftPV
            // 
            this.rdbPanLeftPV.Location = new Point(16, 42);
            this.rdbPanLeftPV.Name = "rdbPanLeftPV";
            this.rdbPanLeftPV.Size = new Size(99, 17);
            this.rdbPanLeftPV.TabIndex = 4;
            this.rdbPanLeftPV.TabStop = true;
            this.rdbPanLeftPV.Text = "*frmGestures_PVSelection";
            this.rdbPanLeftPV.UseVisualStyleBackColor = true;
            // 
            // rdbPanLeftPic
            // 
            this.rdbPanLeftPic.Checked = true;
            this.rdbPanLeftPic.Location = new Point(16, 19);
            this.rdbPanLeftPic.Name = "rdbPanLeftPic";
            this.rdbPanLeftPic.Size = new Size(99, 17);
            this.rdbPanLeftPic.TabIndex = 2;
            this.rdbPanLeftPic.TabStop = true;
            this.rdbPanLeftPic.Text = "*frmGestures_PictureSelection";
            this.rdbPanLeftPic.UseVisualStyleBackColor = true;
            // 
            // picRotate
            // 
            this.picRotate.Image = (Image)My.Resources.Resources.gesture_rotate;
            this.picRotate.Location = new Point(3, 382);
            this.picRotate.Name = "picRotate";
            this.picRotate.Size = new Size(48, 48);
            this.picRotate.SizeMode = PictureBoxSizeMode.StretchImage;
            this.picRotate.TabIndex = 25;
            this.picRotate.TabStop = false;
            // 
            // picZoom
            // 
            this.picZoom.Image = (Image)My.Resources.Resources.gesture_zoom;
            this.picZoom.Location = new Point(3, 306);
            this.picZoom.Name = "picZoom";
            this.picZoom.Size = new Size(48, 48);
            this.picZoom.SizeMode = PictureBoxSizeMode.StretchImage;
            this.picZoom.TabIndex = 24;
            this.picZoom.TabStop = false;
            // 
            // picPanBottom
            // 
            this.picPanBottom.Image = (Image)My.Resources.Resources.gesture_pan_bottom;
            this.picPanBottom.Location = new Point(3, 231);
            this.picPanBottom.Name = "picPanBottom";
            this.picPanBottom.Size = new Size(48, 48);
            this.picPanBottom.SizeMode = PictureBoxSizeMode.StretchImage;
            this.picPanBottom.TabIndex = 23;
            this.picPanBottom.TabStop = false;
            // 
            // picPanTop
            // 
            this.picPanTop.Image = (Image)My.Resources.Resources.gesture_pan_top;
            this.picPanTop.Location = new Point(3, 154);
            this.picPanTop.Name = "picPanTop";
            this.picPanTop.Size = new Size(48, 48);
            this.picPanTop.SizeMode = PictureBoxSizeMode.StretchImage;
            this.picPanTop.TabIndex = 22;
            this.picPanTop.TabStop = false;
            // 
            // picPanRight
            // 
            this.picPanRight.Image = (Image)My.Resources.Resources.gesture_pan_right;
            this.picPanRight.Location = new Point(3, 79);
            this.picPanRight.Name = "picPanRight";
            this.picPanRight.Size = new Size(48, 48);
            this.picPanRight.SizeMode = PictureBoxSizeMode.StretchImage;
            this.picPanRight.TabIndex = 21;
            this.picPanRight.TabStop = false;
            // 
            // picPanLeft
            // 
            this.picPanLeft.Image = (Image)My.Resources.Resources.gesture_pan_left;
            this.picPanLeft.Location = new Point(3, 3);
            this.picPanLeft.Name = "picPanLeft";
            this.picPanLeft.Size = new Size(48, 48);
            this.picPanLeft.SizeMode = PictureBoxSizeMode.StretchImage;
            this.picPanLeft.TabIndex = 20;
            this.picPanLeft.TabStop = false;
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.Image = (Image)My.Resources.Resources.btnCancel_24;
            this.btnCancel.Location = new Point(575, 508);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new Size(108, 29);
            this.btnCancel.TabIndex = 32;
            this.btnCancel.Text = "*btnCancel";
            this.btnCancel.TextAlign = ContentAlignment.MiddleRight;
            this.btnCancel.TextImageRelation = TextImageRelation.ImageBeforeText;
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // btnOK
            // 
            this.btnOK.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.btnOK.DialogResult = DialogResult.OK;
            this.btnOK.Image = (Image)My.Resources.Resources.btnOK_24;
            this.btnOK.Location = new Point(461, 508);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new Size(108, 29);
            this.btnOK.TabIndex = 31;
            this.btnOK.Text = "*btnOK";
            this.btnOK.TextAlign = ContentAlignment.MiddleRight;
            this.btnOK.TextImageRelation = TextImageRelation.ImageBeforeText;
            this.btnOK.UseVisualStyleBackColor = true;
            // 
            // frmGestures
            // 
            this.AutoScaleDimensions = new SizeF(6.0f, 13.0f);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.BackColor = Color.FromArgb(222, 222, 222);
            this.ClientSize = new Size(695, 545);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.SplitContainer1);
            this.KeyPreview = true;
            this.MinimizeBox = false;
            this.MinimumSize = new Size(480, 320);
            this.Name = "frmGestures";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.Text = "*frmGestures";
            SplitContainer1.Panel1.ResumeLayout(false);
            SplitContainer1.Panel2.ResumeLayout(false);
            SplitContainer1.ResumeLayout(false);
            grpPictures.ResumeLayout(false);
            grpGestures.ResumeLayout(false);
            pnlGestures.ResumeLayout(false);
            pnlGestures.PerformLayout();
            grpPanTop.ResumeLayout(false);
            grpRotate.ResumeLayout(false);
            grpZoom.ResumeLayout(false);
            grpPanRight.ResumeLayout(false);
            grpPanBottom.ResumeLayout(false);
            grpPanLeft.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)picRotate).EndInit();
            ((System.ComponentModel.ISupportInitialize)picZoom).EndInit();
            ((System.ComponentModel.ISupportInitialize)picPanBottom).EndInit();
            ((System.ComponentModel.ISupportInitialize)picPanTop).EndInit();
            ((System.ComponentModel.ISupportInitialize)picPanRight).EndInit();
            ((System.ComponentModel.ISupportInitialize)picPanLeft).EndInit();
            ResumeLayout(false);
        }

        internal virtual SplitContainer SplitContainer1
        {
            get
            {
                return _SplitContainer1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _SplitContainer1 = value;
            }
        }

        internal virtual GroupBox grpPictures
        {
            get
            {
                return _grpPictures;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _grpPictures = value;
            }
        }

        internal virtual GroupBox grpGestures
        {
            get
            {
                return _grpGestures;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _grpGestures = value;
            }
        }

        internal virtual Button btnCancel
        {
            get
            {
                return _btnCancel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _btnCancel = value;
            }
        }

        internal virtual Button btnOK
        {
            get
            {
                return _btnOK;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(btnOK_Click);
                if (_btnOK is not null)
                {
                    _btnOK.Click -= value_1;
                }

                _btnOK = value;
                if (_btnOK is not null)
                {
                    _btnOK.Click += value_1;
                }
            }
        }

        internal virtual Panel pnlGestures
        {
            get
            {
                return _pnlGestures;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _pnlGestures = value;
            }
        }

        internal virtual CheckBox chkPanLeft
        {
            get
            {
                return _chkPanLeft;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(Gesture_CheckedChanged);
                if (_chkPanLeft is not null)
                {
                    _chkPanLeft.CheckedChanged -= value_1;
                }

                _chkPanLeft = value;
                if (_chkPanLeft is not null)
                {
                    _chkPanLeft.CheckedChanged += value_1;
                }
            }
        }

        internal virtual GroupBox grpPanLeft
        {
            get
            {
                return _grpPanLeft;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _grpPanLeft = value;
            }
        }

        internal virtual Label lblPanLeft
        {
            get
            {
                return _lblPanLeft;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(PV_Changed);
                if (_lblPanLeft is not null)
                {
                    _lblPanLeft.Click -= value_1;
                }

                _lblPanLeft = value;
                if (_lblPanLeft is not null)
                {
                    _lblPanLeft.Click += value_1;
                }
            }
        }

        internal virtual RadioButton rdbPanLeftPV
        {
            get
            {
                return _rdbPanLeftPV;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(Action_CheckedChanged);
                if (_rdbPanLeftPV is not null)
                {
                    _rdbPanLeftPV.CheckedChanged -= value_1;
                }

                _rdbPanLeftPV = value;
                if (_rdbPanLeftPV is not null)
                {
                    _rdbPanLeftPV.CheckedChanged += value_1;
                }
            }
        }

        internal virtual RadioButton rdbPanLeftPic
        {
            get
            {
                return _rdbPanLeftPic;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(Action_CheckedChanged);
                if (_rdbPanLeftPic is not null)
                {
                    _rdbPanLeftPic.CheckedChanged -= value_1;
                }

                _rdbPanLeftPic = value;
                if (_rdbPanLeftPic is not null)
                {
                    _rdbPanLeftPic.CheckedChanged += value_1;
                }
            }
        }

        internal virtual ComboBox cmbPanLeft
        {
            get
            {
                return _cmbPanLeft;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(Pic_Changed);
                if (_cmbPanLeft is not null)
                {
                    _cmbPanLeft.SelectedIndexChanged -= value_1;
                }

                _cmbPanLeft = value;
                if (_cmbPanLeft is not null)
                {
                    _cmbPanLeft.SelectedIndexChanged += value_1;
                }
            }
        }

        internal virtual PictureBox picRotate
        {
            get
            {
                return _picRotate;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _picRotate = value;
            }
        }

        internal virtual PictureBox picZoom
        {
            get
            {
                return _picZoom;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _picZoom = value;
            }
        }

        internal virtual PictureBox picPanBottom
        {
            get
            {
                return _picPanBottom;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _picPanBottom = value;
            }
        }

        internal virtual PictureBox picPanTop
        {
            get
            {
                return _picPanTop;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _picPanTop = value;
            }
        }

        internal virtual PictureBox picPanRight
        {
            get
            {
                return _picPanRight;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _picPanRight = value;
            }
        }

        internal virtual PictureBox picPanLeft
        {
            get
            {
                return _picPanLeft;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _picPanLeft = value;
            }
        }

        internal virtual CheckBox chkRotate
        {
            get
            {
                return _chkRotate;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(Gesture_CheckedChanged);
                if (_chkRotate is not null)
                {
                    _chkRotate.CheckedChanged -= value_1;
                }

                _chkRotate = value;
                if (_chkRotate is not null)
                {
                    _chkRotate.CheckedChanged += value_1;
                }
            }
        }

        internal virtual GroupBox grpRotate
        {
            get
            {
                return _grpRotate;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _grpRotate = value;
            }
        }

        internal virtual Label lblRotate
        {
            get
            {
                return _lblRotate;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(PV_Changed);
                if (_lblRotate is not null)
                {
                    _lblRotate.Click -= value_1;
                }

                _lblRotate = value;
                if (_lblRotate is not null)
                {
                    _lblRotate.Click += value_1;
                }
            }
        }

        internal virtual RadioButton rdbRotatePV
        {
            get
            {
                return _rdbRotatePV;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(Action_CheckedChanged);
                if (_rdbRotatePV is not null)
                {
                    _rdbRotatePV.CheckedChanged -= value_1;
                }

                _rdbRotatePV = value;
                if (_rdbRotatePV is not null)
                {
                    _rdbRotatePV.CheckedChanged += value_1;
                }
            }
        }

        internal virtual RadioButton rdbRotatePic
        {
            get
            {
                return _rdbRotatePic;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(Action_CheckedChanged);
                if (_rdbRotatePic is not null)
                {
                    _rdbRotatePic.CheckedChanged -= value_1;
                }

                _rdbRotatePic = value;
                if (_rdbRotatePic is not null)
                {
                    _rdbRotatePic.CheckedChanged += value_1;
                }
            }
        }

        internal virtual ComboBox cmbRotate
        {
            get
            {
                return _cmbRotate;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(Pic_Changed);
                if (_cmbRotate is not null)
                {
                    _cmbRotate.SelectedIndexChanged -= value_1;
                }

                _cmbRotate = value;
                if (_cmbRotate is not null)
                {
                    _cmbRotate.SelectedIndexChanged += value_1;
                }
            }
        }

        internal virtual CheckBox chkZoom
        {
            get
            {
                return _chkZoom;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(Gesture_CheckedChanged);
                if (_chkZoom is not null)
                {
                    _chkZoom.CheckedChanged -= value_1;
                }

                _chkZoom = value;
                if (_chkZoom is not null)
                {
                    _chkZoom.CheckedChanged += value_1;
                }
            }
        }

        internal virtual GroupBox grpZoom
        {
            get
            {
                return _grpZoom;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _grpZoom = value;
            }
        }

        internal virtual Label lblZoom
        {
            get
            {
                return _lblZoom;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(PV_Changed);
                if (_lblZoom is not null)
                {
                    _lblZoom.Click -= value_1;
                }

                _lblZoom = value;
                if (_lblZoom is not null)
                {
                    _lblZoom.Click += value_1;
                }
            }
        }

        internal virtual RadioButton rdbZoomPV
        {
            get
            {
                return _rdbZoomPV;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(Action_CheckedChanged);
                if (_rdbZoomPV is not null)
                {
                    _rdbZoomPV.CheckedChanged -= value_1;
                }

                _rdbZoomPV = value;
                if (_rdbZoomPV is not null)
                {
                    _rdbZoomPV.CheckedChanged += value_1;
                }
            }
        }

        internal virtual RadioButton rdbZoomPic
        {
            get
            {
                return _rdbZoomPic;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(Action_CheckedChanged);
                if (_rdbZoomPic is not null)
                {
                    _rdbZoomPic.CheckedChanged -= value_1;
                }

                _rdbZoomPic = value;
                if (_rdbZoomPic is not null)
                {
                    _rdbZoomPic.CheckedChanged += value_1;
                }
            }
        }

        internal virtual ComboBox cmbZoom
        {
            get
            {
                return _cmbZoom;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(Pic_Changed);
                if (_cmbZoom is not null)
                {
                    _cmbZoom.SelectedIndexChanged -= value_1;
                }

                _cmbZoom = value;
                if (_cmbZoom is not null)
                {
                    _cmbZoom.SelectedIndexChanged += value_1;
                }
            }
        }

        internal virtual CheckBox chkPanBottom
        {
            get
            {
                return _chkPanBottom;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(Gesture_CheckedChanged);
                if (_chkPanBottom is not null)
                {
                    _chkPanBottom.CheckedChanged -= value_1;
                }

                _chkPanBottom = value;
                if (_chkPanBottom is not null)
                {
                    _chkPanBottom.CheckedChanged += value_1;
                }
            }
        }

        internal virtual GroupBox grpPanBottom
        {
            get
            {
                return _grpPanBottom;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _grpPanBottom = value;
            }
        }

        internal virtual Label lblPanBottom
        {
            get
            {
                return _lblPanBottom;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(PV_Changed);
                if (_lblPanBottom is not null)
                {
                    _lblPanBottom.Click -= value_1;
                }

                _lblPanBottom = value;
                if (_lblPanBottom is not null)
                {
                    _lblPanBottom.Click += value_1;
                }
            }
        }

        internal virtual RadioButton rdbPanBottomPV
        {
            get
            {
                return _rdbPanBottomPV;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(Action_CheckedChanged);
                if (_rdbPanBottomPV is not null)
                {
                    _rdbPanBottomPV.CheckedChanged -= value_1;
                }

                _rdbPanBottomPV = value;
                if (_rdbPanBottomPV is not null)
                {
                    _rdbPanBottomPV.CheckedChanged += value_1;
                }
            }
        }

        internal virtual RadioButton rdbPanBottomPic
        {
            get
            {
                return _rdbPanBottomPic;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(Action_CheckedChanged);
                if (_rdbPanBottomPic is not null)
                {
                    _rdbPanBottomPic.CheckedChanged -= value_1;
                }

                _rdbPanBottomPic = value;
                if (_rdbPanBottomPic is not null)
                {
                    _rdbPanBottomPic.CheckedChanged += value_1;
                }
            }
        }

        internal virtual ComboBox cmbPanBottom
        {
            get
            {
                return _cmbPanBottom;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(Pic_Changed);
                if (_cmbPanBottom is not null)
                {
                    _cmbPanBottom.SelectedIndexChanged -= value_1;
                }

                _cmbPanBottom = value;
                if (_cmbPanBottom is not null)
                {
                    _cmbPanBottom.SelectedIndexChanged += value_1;
                }
            }
        }

        internal virtual CheckBox chkPanTop
        {
            get
            {
                return _chkPanTop;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(Gesture_CheckedChanged);
                if (_chkPanTop is not null)
                {
                    _chkPanTop.CheckedChanged -= value_1;
                }

                _chkPanTop = value;
                if (_chkPanTop is not null)
                {
                    _chkPanTop.CheckedChanged += value_1;
                }
            }
        }

        internal virtual GroupBox grpPanTop
        {
            get
            {
                return _grpPanTop;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _grpPanTop = value;
            }
        }

        internal virtual Label lblPanTop
        {
            get
            {
                return _lblPanTop;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(PV_Changed);
                if (_lblPanTop is not null)
                {
                    _lblPanTop.Click -= value_1;
                }

                _lblPanTop = value;
                if (_lblPanTop is not null)
                {
                    _lblPanTop.Click += value_1;
                }
            }
        }

        internal virtual RadioButton rdbPanTopPV
        {
            get
            {
                return _rdbPanTopPV;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(Action_CheckedChanged);
                if (_rdbPanTopPV is not null)
                {
                    _rdbPanTopPV.CheckedChanged -= value_1;
                }

                _rdbPanTopPV = value;
                if (_rdbPanTopPV is not null)
                {
                    _rdbPanTopPV.CheckedChanged += value_1;
                }
            }
        }

        internal virtual RadioButton rdbPanTopPic
        {
            get
            {
                return _rdbPanTopPic;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(Action_CheckedChanged);
                if (_rdbPanTopPic is not null)
                {
                    _rdbPanTopPic.CheckedChanged -= value_1;
                }

                _rdbPanTopPic = value;
                if (_rdbPanTopPic is not null)
                {
                    _rdbPanTopPic.CheckedChanged += value_1;
                }
            }
        }

        internal virtual ComboBox cmbPanTop
        {
            get
            {
                return _cmbPanTop;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(Pic_Changed);
                if (_cmbPanTop is not null)
                {
                    _cmbPanTop.SelectedIndexChanged -= value_1;
                }

                _cmbPanTop = value;
                if (_cmbPanTop is not null)
                {
                    _cmbPanTop.SelectedIndexChanged += value_1;
                }
            }
        }

        internal virtual CheckBox chkPanRight
        {
            get
            {
                return _chkPanRight;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(Gesture_CheckedChanged);
                if (_chkPanRight is not null)
                {
                    _chkPanRight.CheckedChanged -= value_1;
                }

                _chkPanRight = value;
                if (_chkPanRight is not null)
                {
                    _chkPanRight.CheckedChanged += value_1;
                }
            }
        }

        internal virtual GroupBox grpPanRight
        {
            get
            {
                return _grpPanRight;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _grpPanRight = value;
            }
        }

        internal virtual Label lblPanRight
        {
            get
            {
                return _lblPanRight;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(PV_Changed);
                if (_lblPanRight is not null)
                {
                    _lblPanRight.Click -= value_1;
                }

                _lblPanRight = value;
                if (_lblPanRight is not null)
                {
                    _lblPanRight.Click += value_1;
                }
            }
        }

        internal virtual RadioButton rdbPanRightPV
        {
            get
            {
                return _rdbPanRightPV;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(Action_CheckedChanged);
                if (_rdbPanRightPV is not null)
                {
                    _rdbPanRightPV.CheckedChanged -= value_1;
                }

                _rdbPanRightPV = value;
                if (_rdbPanRightPV is not null)
                {
                    _rdbPanRightPV.CheckedChanged += value_1;
                }
            }
        }

        internal virtual RadioButton rdbPanRightPic
        {
            get
            {
                return _rdbPanRightPic;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(Action_CheckedChanged);
                if (_rdbPanRightPic is not null)
                {
                    _rdbPanRightPic.CheckedChanged -= value_1;
                }

                _rdbPanRightPic = value;
                if (_rdbPanRightPic is not null)
                {
                    _rdbPanRightPic.CheckedChanged += value_1;
                }
            }
        }

        internal virtual ComboBox cmbPanRight
        {
            get
            {
                return _cmbPanRight;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(Pic_Changed);
                if (_cmbPanRight is not null)
                {
                    _cmbPanRight.SelectedIndexChanged -= value_1;
                }

                _cmbPanRight = value;
                if (_cmbPanRight is not null)
                {
                    _cmbPanRight.SelectedIndexChanged += value_1;
                }
            }
        }

        internal virtual ListBox lstPictures
        {
            get
            {
                return _lstPictures;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(lstPictures_SelectedIndexChanged);
                if (_lstPictures is not null)
                {
                    _lstPictures.SelectedIndexChanged -= value_1;
                }

                _lstPictures = value;
                if (_lstPictures is not null)
                {
                    _lstPictures.SelectedIndexChanged += value_1;
                }
            }
        }

        private SplitContainer _SplitContainer1;
        private GroupBox _grpPictures;
        private GroupBox _grpGestures;
        private Button _btnCancel;
        private Button _btnOK;
        private Panel _pnlGestures;
        private CheckBox _chkPanLeft;
        private GroupBox _grpPanLeft;
        private Label _lblPanLeft;
        private RadioButton _rdbPanLeftPV;
        private RadioButton _rdbPanLeftPic;
        private ComboBox _cmbPanLeft;
        private PictureBox _picRotate;
        private PictureBox _picZoom;
        private PictureBox _picPanBottom;
        private PictureBox _picPanTop;
        private PictureBox _picPanRight;
        private PictureBox _picPanLeft;
        private CheckBox _chkRotate;
        private GroupBox _grpRotate;
        private Label _lblRotate;
        private RadioButton _rdbRotatePV;
        private RadioButton _rdbRotatePic;
        private ComboBox _cmbRotate;
        private CheckBox _chkZoom;
        private GroupBox _grpZoom;
        private Label _lblZoom;
        private RadioButton _rdbZoomPV;
        private RadioButton _rdbZoomPic;
        private ComboBox _cmbZoom;
        private CheckBox _chkPanBottom;
        private GroupBox _grpPanBottom;
        private Label _lblPanBottom;
        private RadioButton _rdbPanBottomPV;
        private RadioButton _rdbPanBottomPic;
        private ComboBox _cmbPanBottom;
        private CheckBox _chkPanTop;
        private GroupBox _grpPanTop;
        private Label _lblPanTop;
        private RadioButton _rdbPanTopPV;
        private RadioButton _rdbPanTopPic;
        private ComboBox _cmbPanTop;
        private CheckBox _chkPanRight;
        private GroupBox _grpPanRight;
        private Label _lblPanRight;
        private RadioButton _rdbPanRightPV;
        private RadioButton _rdbPanRightPic;
        private ComboBox _cmbPanRight;
        private ListBox _lstPictures;
        private List<GestureConfiguration> _gestureConfigurations;
        private GestureConfiguration _gc;
        private bool _loadingConfiguration;

        public frmGestures()
        {
            FormClosing += new FormClosingEventHandler(frmGestures_FormClosing);
            KeyUp += new KeyEventHandler(frmGestures_KeyUp);
            Load += new EventHandler(frmGestures_Load);
            InitializeComponent();
            loadSettings();
        }

        private void getPictureList()
        {
            List<string> data = default;
            int clmNrIndex;
            int i;
            int loopTo;
            int lngNr;
            string[] picStrings;
            string[] extraItems;
            string[] comboItems;
            try
            {
                if (GlobalFile.frmPictureListe0 is not null && !GlobalFile.frmPictureListe0.IsDisposed)
                {
                    data = new List<string>();
                    clmNrIndex = GlobalFile.frmPictureListe0.dgvPictures.Columns["clmNr"].Index;
                    i = 0;
                    loopTo = GlobalFile.frmPictureListe0.dgvPictures.RowCount - 1;
                    for (i = 0; i <= loopTo; i++)
                    {
                        lngNr = (int)Math.Round(Conversion.Val(GlobalFile.frmPictureListe0.dgvPictures[clmNrIndex, i].Value));
                        data.Add(GlobalFile.frmPictureListe0.getItemString(lngNr));
                    }

                    picStrings = data.ToArray();
                    extraItems = new string[] { GlobalFile.Language.GetString("*frmGestures_PreviousPicture"), GlobalFile.Language.GetString("*frmGestures_PictureBack"), GlobalFile.Language.GetString("*frmGestures_PictureForward") };
                    comboItems = extraItems;
                    lstPictures.Items.AddRange(picStrings);
                    cmbPanLeft.Items.AddRange(comboItems);
                    cmbPanLeft.Items.AddRange(picStrings);
                    cmbPanRight.Items.AddRange(comboItems);
                    cmbPanRight.Items.AddRange(picStrings);
                    cmbPanTop.Items.AddRange(comboItems);
                    cmbPanTop.Items.AddRange(picStrings);
                    cmbPanBottom.Items.AddRange(comboItems);
                    cmbPanBottom.Items.AddRange(picStrings);
                    cmbZoom.Items.AddRange(comboItems);
                    cmbZoom.Items.AddRange(picStrings);
                    cmbRotate.Items.AddRange(comboItems);
                    cmbRotate.Items.AddRange(picStrings);
                    if (lstPictures.Items.Count > 0)
                        lstPictures.SelectedIndex = 0;
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
            finally
            {
                picStrings = null;
                comboItems = null;
                if (data is not null)
                {
                    data.Clear();
                    data = null;
                }
            }
        }

        private void loadSettings()
        {
            try
            {
                _gestureConfigurations = new List<GestureConfiguration>();
                if (GlobalFile.glbProject.gestureConfigurations is not null && GlobalFile.glbProject.gestureConfigurations.Count > 0)
                {
                    int i = 0;
                    int loopTo = GlobalFile.glbProject.gestureConfigurations.Count - 1;
                    for (i = 0; i <= loopTo; i++)
                        _gestureConfigurations.Add(new GestureConfiguration(GlobalFile.glbProject.gestureConfigurations[i]));
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
        }

        private void saveSettings()
        {
            try
            {
                if (GlobalFile.glbProject.gestureConfigurations is not null)
                {
                    GlobalFile.glbProject.gestureConfigurations.Clear();
                }
                else
                {
                    GlobalFile.glbProject.gestureConfigurations = new List<GestureConfiguration>();
                }

                if (_gestureConfigurations is not null && _gestureConfigurations.Count > 0)
                {
                    int i = 0;
                    int loopTo = _gestureConfigurations.Count - 1;
                    for (i = 0; i <= loopTo; i++)
                        GlobalFile.glbProject.gestureConfigurations.Add(new GestureConfiguration(_gestureConfigurations[i]));
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
        }

        private void ShowGestureConfiguration(GestureConfiguration gc)
        {
            _loadingConfiguration = true;
            try
            {
                if (gc is not null)
                {
                    _gc = gc;
                    if (!grpGestures.Enabled)
                        grpGestures.Enabled = true;
                    Gesture g;
                    if (gc.PanLeftGesture is not null)
                    {
                        g = gc.PanLeftGesture;
                        chkPanLeft.Checked = g.Active;
                        switch (g.Action)
                        {
                            case GestureAction.PictureChange:
                                {
                                    rdbPanLeftPic.Checked = true;
                                    break;
                                }

                            case GestureAction.SetBit:
                                {
                                    rdbPanLeftPV.Checked = true;
                                    break;
                                }
                        }

                        if (g.PVAdr is not null)
                        {
                            lblPanLeft.Text = g.PVAdr.ToString();
                        }
                        else
                        {
                            lblPanLeft.Text = "0/0/0/0";
                        }

                        SelectPictureIndex(cmbPanLeft, g.Picture);
                        g = null;
                    }

                    if (gc.PanRightGesture is not null)
                    {
                        g = gc.PanRightGesture;
                        chkPanRight.Checked = g.Active;
                        switch (g.Action)
                        {
                            case GestureAction.PictureChange:
                                {
                                    rdbPanRightPic.Checked = true;
                                    break;
                                }

                            case GestureAction.SetBit:
                                {
                                    rdbPanRightPV.Checked = true;
                                    break;
                                }
                        }

                        if (g.PVAdr is not null)
                        {
                            lblPanRight.Text = g.PVAdr.ToString();
                        }
                        else
                        {
                            lblPanRight.Text = "0/0/0/0";
                        }

                        SelectPictureIndex(cmbPanRight, g.Picture);
                        g = null;
                    }

                    if (gc.PanTopGesture is not null)
                    {
                        g = gc.PanTopGesture;
                        chkPanTop.Checked = g.Active;
                        switch (g.Action)
                        {
                            case GestureAction.PictureChange:
                                {
                                    rdbPanTopPic.Checked = true;
                                    break;
                                }

                            case GestureAction.SetBit:
                                {
                                    rdbPanTopPV.Checked = true;
                                    break;
                                }
                        }

                        if (g.PVAdr is not null)
                        {
                            lblPanTop.Text = g.PVAdr.ToString();
                        }
                        else
                        {
                            lblPanTop.Text = "0/0/0/0";
                        }

                        SelectPictureIndex(cmbPanTop, g.Picture);
                        g = null;
                    }

                    if (gc.PanBottomGesture is not null)
                    {
                        g = gc.PanBottomGesture;
                        chkPanBottom.Checked = g.Active;
                        switch (g.Action)
                        {
                            case GestureAction.PictureChange:
                                {
                                    rdbPanBottomPic.Checked = true;
                                    break;
                                }

                            case GestureAction.SetBit:
                                {
                                    rdbPanBottomPV.Checked = true;
                                    break;
                                }
                        }

                        if (g.PVAdr is not null)
                        {
                            lblPanBottom.Text = g.PVAdr.ToString();
                        }
                        else
                        {
                            lblPanBottom.Text = "0/0/0/0";
                        }

                        SelectPictureIndex(cmbPanBottom, g.Picture);
                        g = null;
                    }

                    if (gc.ZoomGesture is not null)
                    {
                        g = gc.ZoomGesture;
                        chkZoom.Checked = g.Active;
                        switch (g.Action)
                        {
                            case GestureAction.PictureChange:
                                {
                                    rdbZoomPic.Checked = true;
                                    break;
                                }

                            case GestureAction.SetBit:
                                {
                                    rdbZoomPV.Checked = true;
                                    break;
                                }
                        }

                        if (g.PVAdr is not null)
                        {
                            lblZoom.Text = g.PVAdr.ToString();
                        }
                        else
                        {
                            lblZoom.Text = "0/0/0/0";
                        }

                        SelectPictureIndex(cmbZoom, g.Picture);
                        g = null;
                    }

                    if (gc.RotateGesture is not null)
                    {
                        g = gc.RotateGesture;
                        chkRotate.Checked = g.Active;
                        switch (g.Action)
                        {
                            case GestureAction.PictureChange:
                                {
                                    rdbRotatePic.Checked = true;
                                    break;
                                }

                            case GestureAction.SetBit:
                                {
                                    rdbRotatePV.Checked = true;
                                    break;
                                }
                        }

                        if (g.PVAdr is not null)
                        {
                            lblRotate.Text = g.PVAdr.ToString();
                        }
                        else
                        {
                            lblRotate.Text = "0/0/0/0";
                        }

                        SelectPictureIndex(cmbRotate, g.Picture);
                        g = null;
                    }
                }
                else
                {
                    _gc = null;
                    if (grpGestures.Enabled)
                        grpGestures.Enabled = false;
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }

            _loadingConfiguration = false;
        }

        private void SelectPictureIndex(ComboBox cmb, int picNr)
        {
            string tmpStr = null;
            bool comboItemFound = false;
            try
            {
                if (cmb is not null && !cmb.IsDisposed)
                {
                    if (picNr > 0)
                    {
                        if (cmb.Items is not null && cmb.Items.Count > 0)
                        {
                            int i = 0;
                            int loopTo = cmb.Items.Count - 1;
                            for (i = 0; i <= loopTo; i++)
                            {
                                if (cmb.Items[i] is not null)
                                {
                                    tmpStr = cmb.Items[i].ToString();
                                    if (tmpStr is not null && tmpStr.StartsWith(Strings.Format(picNr, "0000"), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        cmb.SelectedIndex = i;
                                        comboItemFound = true;
                                        break;
                                    }
                                }
                            }
                        }
                    }
                    else if (picNr == -1)
                    {
                        if (cmb.Items is not null && cmb.Items.Count > 0)
                        {
                            int i = 0;
                            int loopTo1 = cmb.Items.Count - 1;
                            for (i = 0; i <= loopTo1; i++)
                            {
                                if (cmb.Items[i] is not null)
                                {
                                    tmpStr = cmb.Items[i].ToString();
                                    if (tmpStr is not null && string.Compare(tmpStr, GlobalFile.Language.GetString("*frmGestures_PreviousPicture"), true) == 0)
                                    {
                                        cmb.SelectedIndex = i;
                                        comboItemFound = true;
                                        break;
                                    }
                                }
                            }
                        }
                    }
                    else if (picNr == -2)
                    {
                        if (cmb.Items is not null && cmb.Items.Count > 0)
                        {
                            int i = 0;
                            int loopTo2 = cmb.Items.Count - 1;
                            for (i = 0; i <= loopTo2; i++)
                            {
                                if (cmb.Items[i] is not null)
                                {
                                    tmpStr = cmb.Items[i].ToString();
                                    if (tmpStr is not null && string.Compare(tmpStr, GlobalFile.Language.GetString("*frmGestures_PictureBack"), true) == 0)
                                    {
                                        cmb.SelectedIndex = i;
                                        comboItemFound = true;
                                        break;
                                    }
                                }
                            }
                        }
                    }
                    else if (picNr == -3)
                    {
                        if (cmb.Items is not null && cmb.Items.Count > 0)
                        {
                            int i = 0;
                            int loopTo3 = cmb.Items.Count - 1;
                            for (i = 0; i <= loopTo3; i++)
                            {
                                if (cmb.Items[i] is not null)
                                {
                                    tmpStr = cmb.Items[i].ToString();
                                    if (tmpStr is not null && string.Compare(tmpStr, GlobalFile.Language.GetString("*frmGestures_PictureForward"), true) == 0)
                                    {
                                        cmb.SelectedIndex = i;
                                        comboItemFound = true;
                                        break;
                                    }
                                }
                            }
                        }
                    }

                    if (!comboItemFound)
                    {
                        cmb.SelectedIndex = -1;
                    }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
            finally
            {
                tmpStr = null;
            }
        }

        private int ExtractPictureNr(string picString)
        {
            string[] strAry = null;
            int tmpInt = 0;
            try
            {
                if (picString is not null && Operators.CompareString(picString, string.Empty, false) != 0)
                {
                    bool trueValue = true;
                    if (trueValue == (string.Compare(picString, GlobalFile.Language.GetString("*frmGestures_PreviousPicture"), true) == 0))
                    {
                        tmpInt = -1;
                    }
                    else if (trueValue == (string.Compare(picString, GlobalFile.Language.GetString("*frmGestures_PictureBack"), true) == 0))
                    {
                        tmpInt = -2;
                    }
                    else if (trueValue == (string.Compare(picString, GlobalFile.Language.GetString("*frmGestures_PictureForward"), true) == 0))
                    {
                        tmpInt = -3;
                    }
                    else
                    {
                        strAry = picString.Split(' ');
                        if (strAry is not null && strAry.Length > 0 && !int.TryParse(strAry[0], out tmpInt))
                        {
                            tmpInt = 0;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
            finally
            {
                strAry = null;
            }

            return tmpInt;
        }

        private void frmGestures_FormClosing(object sender, FormClosingEventArgs e)
        {
            GlobalFile.SaveFormState(this, "");
        }

        private void frmGestures_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                Close();
            }

            // Help
            if (e.KeyCode == Keys.F1)
            {
                GlobalFile.CallHelp(this, 1620);
            }
        }

        private void frmGestures_Load(object sender, EventArgs e)
        {
            GlobalFile.LoadFormState(this, "");
            Text = GlobalFile.Language.GetString(Text);
            foreach (Control tmpCtrl in Controls)
            {
                tmpCtrl.Text = GlobalFile.Language.GetString(tmpCtrl.Text);
                foreach (Control tmpCtrl2 in tmpCtrl.Controls)
                {
                    tmpCtrl2.Text = GlobalFile.Language.GetString(tmpCtrl2.Text);
                    foreach (Control tmpCtrl3 in tmpCtrl2.Controls)
                    {
                        tmpCtrl3.Text = GlobalFile.Language.GetString(tmpCtrl3.Text);
                        foreach (Control tmpCtrl4 in tmpCtrl3.Controls)
                        {
                            tmpCtrl4.Text = GlobalFile.Language.GetString(tmpCtrl4.Text);
                            foreach (Control tmpCtrl5 in tmpCtrl4.Controls)
                            {
                                tmpCtrl5.Text = GlobalFile.Language.GetString(tmpCtrl5.Text);
                                foreach (Control tmpCtrl6 in tmpCtrl5.Controls)
                                    tmpCtrl6.Text = GlobalFile.Language.GetString(tmpCtrl6.Text);
                            }
                        }
                    }
                }
            }

            getPictureList();
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            saveSettings();
            GlobalFile.SetChangeFlag(true);
        }

        private void Gesture_CheckedChanged(object sender, EventArgs e)
        {
            CheckBox chkSource = null;
            try
            {
                if (sender is not null && sender is CheckBox && _gc is not null)
                {
                    chkSource = (CheckBox)sender;
                    BorderStyle brdStyle;
                    Color bkgCol;
                    if (chkSource.Checked)
                    {
                        brdStyle = BorderStyle.FixedSingle;
                        bkgCol = Color.FromArgb(235, 235, 235);
                    }
                    else
                    {
                        brdStyle = BorderStyle.None;
                        bkgCol = Color.FromArgb(222, 222, 222);
                    }

                    bool trueValue = true;
                    if (trueValue == ReferenceEquals(chkSource, chkPanLeft))
                    {
                        grpPanLeft.Enabled = chkSource.Checked;
                        if (_gc.PanLeftGesture is not null)
                            _gc.PanLeftGesture.Active = chkSource.Checked;
                        lblPanLeft.BorderStyle = brdStyle;
                        lblPanLeft.BackColor = bkgCol;
                    }

                    if (trueValue == ReferenceEquals(chkSource, chkPanRight))
                    {
                        grpPanRight.Enabled = chkSource.Checked;
                        if (_gc.PanRightGesture is not null)
                            _gc.PanRightGesture.Active = chkSource.Checked;
                        lblPanRight.BorderStyle = brdStyle;
                        lblPanRight.BackColor = bkgCol;
                    }

                    if (trueValue == ReferenceEquals(chkSource, chkPanTop))
                    {
                        grpPanTop.Enabled = chkSource.Checked;
                        if (_gc.PanTopGesture is not null)
                            _gc.PanTopGesture.Active = chkSource.Checked;
                        lblPanTop.BorderStyle = brdStyle;
                        lblPanTop.BackColor = bkgCol;
                    }

                    if (trueValue == ReferenceEquals(chkSource, chkPanBottom))
                    {
                        grpPanBottom.Enabled = chkSource.Checked;
                        if (_gc.PanBottomGesture is not null)
                            _gc.PanBottomGesture.Active = chkSource.Checked;
                        lblPanBottom.BorderStyle = brdStyle;
                        lblPanBottom.BackColor = bkgCol;
                    }

                    if (trueValue == ReferenceEquals(chkSource, chkZoom))
                    {
                        grpZoom.Enabled = chkSource.Checked;
                        if (_gc.ZoomGesture is not null)
                            _gc.ZoomGesture.Active = chkSource.Checked;
                        lblZoom.BorderStyle = brdStyle;
                        lblZoom.BackColor = bkgCol;
                    }

                    if (trueValue == ReferenceEquals(chkSource, chkRotate))
                    {
                        grpRotate.Enabled = chkSource.Checked;
                        if (_gc.RotateGesture is not null)
                            _gc.RotateGesture.Active = chkSource.Checked;
                        lblRotate.BorderStyle = brdStyle;
                        lblRotate.BackColor = bkgCol;
                    }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
            finally
            {
                chkSource = null;
            }
        }

        private void PV_Changed(object sender, EventArgs e)
        {
            Label lblSource = null;
            frmVDFGruppe fVdf = null;
            int grNr = 0;
            int pvNr = 0;
            int offsetNr = 0;
            int bitNr = 0;
            try
            {
                if (!_loadingConfiguration && sender is not null && sender is Label && _gc is not null)
                {
                    lblSource = (Label)sender;
                    fVdf = new frmVDFGruppe(new PVRestrictions(OffsetMode.free, BitCountMode.ZeroAndOneOnly), 1)
                    {
                        ActualPV = new PVADR(lblSource.Text)
                    };
                    if (fVdf.ShowDialog() == DialogResult.OK && fVdf.ActualPV is not null)
                    {
                        lblSource.Text = fVdf.ActualPV.ToString();
                        var pvAdr = fVdf.ActualPV;
                        grNr = fVdf.ActualPV.GR;
                        pvNr = fVdf.ActualPV.PV;
                        offsetNr = fVdf.ActualPV.Offset;
                        bitNr = fVdf.ActualPV.BitAnzahl;
                        pvAdr = null;
                        bool trueValue = true;
                        if (trueValue == ReferenceEquals(lblSource, lblPanLeft))
                        {
                            rdbPanLeftPV.Checked = true;
                            if (_gc.PanLeftGesture is not null)
                                _gc.PanLeftGesture.PVAdr = new PVADR(grNr, pvNr, offsetNr, bitNr, 0);
                        }
                        else if (trueValue == ReferenceEquals(lblSource, lblPanRight))
                        {
                            rdbPanRightPV.Checked = true;
                            if (_gc.PanRightGesture is not null)
                                _gc.PanRightGesture.PVAdr = new PVADR(grNr, pvNr, offsetNr, bitNr, 0);
                        }
                        else if (trueValue == ReferenceEquals(lblSource, lblPanTop))
                        {
                            rdbPanTopPV.Checked = true;
                            if (_gc.PanTopGesture is not null)
                                _gc.PanTopGesture.PVAdr = new PVADR(grNr, pvNr, offsetNr, bitNr, 0);
                        }
                        else if (trueValue == ReferenceEquals(lblSource, lblPanBottom))
                        {
                            rdbPanBottomPV.Checked = true;
                            if (_gc.PanBottomGesture is not null)
                                _gc.PanBottomGesture.PVAdr = new PVADR(grNr, pvNr, offsetNr, bitNr, 0);
                        }
                        else if (trueValue == ReferenceEquals(lblSource, lblZoom))
                        {
                            rdbZoomPV.Checked = true;
                            if (_gc.ZoomGesture is not null)
                                _gc.ZoomGesture.PVAdr = new PVADR(grNr, pvNr, offsetNr, bitNr, 0);
                        }
                        else if (trueValue == ReferenceEquals(lblSource, lblRotate))
                        {
                            rdbRotatePV.Checked = true;
                            if (_gc.RotateGesture is not null)
                                _gc.RotateGesture.PVAdr = new PVADR(grNr, pvNr, offsetNr, bitNr, 0);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
            finally
            {
                lblSource = null;
                if (fVdf is not null)
                {
                    fVdf.Dispose();
                    fVdf = null;
                }
            }
        }

        private void Pic_Changed(object sender, EventArgs e)
        {
            ComboBox cmbSource = null;
            try
            {
                if (!_loadingConfiguration && sender is not null && sender is ComboBox && _gc is not null)
                {
                    cmbSource = (ComboBox)sender;
                    if (cmbSource.SelectedItem is not null)
                    {
                        bool trueValue = true;
                        if (trueValue == ReferenceEquals(cmbSource, cmbPanLeft))
                        {
                            rdbPanLeftPic.Checked = true;
                            if (_gc.PanLeftGesture is not null)
                                _gc.PanLeftGesture.Picture = ExtractPictureNr(cmbSource.SelectedItem.ToString());
                            lblPanLeft.BorderStyle = BorderStyle.FixedSingle;
                        }
                        else if (trueValue == ReferenceEquals(cmbSource, cmbPanRight))
                        {
                            rdbPanRightPic.Checked = true;
                            if (_gc.PanRightGesture is not null)
                                _gc.PanRightGesture.Picture = ExtractPictureNr(cmbSource.SelectedItem.ToString());
                        }
                        else if (trueValue == ReferenceEquals(cmbSource, cmbPanTop))
                        {
                            rdbPanTopPic.Checked = true;
                            if (_gc.PanTopGesture is not null)
                                _gc.PanTopGesture.Picture = ExtractPictureNr(cmbSource.SelectedItem.ToString());
                        }
                        else if (trueValue == ReferenceEquals(cmbSource, cmbPanBottom))
                        {
                            rdbPanBottomPic.Checked = true;
                            if (_gc.PanBottomGesture is not null)
                                _gc.PanBottomGesture.Picture = ExtractPictureNr(cmbSource.SelectedItem.ToString());
                        }
                        else if (trueValue == ReferenceEquals(cmbSource, cmbZoom))
                        {
                            rdbZoomPic.Checked = true;
                            if (_gc.ZoomGesture is not null)
                                _gc.ZoomGesture.Picture = ExtractPictureNr(cmbSource.SelectedItem.ToString());
                        }
                        else if (trueValue == ReferenceEquals(cmbSource, cmbRotate))
                        {
                            rdbRotatePic.Checked = true;
                            if (_gc.RotateGesture is not null)
                                _gc.RotateGesture.Picture = ExtractPictureNr(cmbSource.SelectedItem.ToString());
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
            finally
            {
                cmbSource = null;
            }
        }

        private void Action_CheckedChanged(object sender, EventArgs e)
        {
            RadioButton rdbSource = null;
            try
            {
                if (!_loadingConfiguration && sender is not null && sender is RadioButton && _gc is not null)
                {
                    rdbSource = (RadioButton)sender;
                    if (rdbSource.Checked)
                    {
                        bool trueValue = true;
                        if (trueValue == ReferenceEquals(rdbSource, rdbPanLeftPic))
                        {
                            if (_gc.PanLeftGesture is not null)
                                _gc.PanLeftGesture.Action = GestureAction.PictureChange;
                        }
                        else if (trueValue == ReferenceEquals(rdbSource, rdbPanLeftPV))
                        {
                            if (_gc.PanLeftGesture is not null)
                                _gc.PanLeftGesture.Action = GestureAction.SetBit;
                        }
                        else if (trueValue == ReferenceEquals(rdbSource, rdbPanRightPic))
                        {
                            if (_gc.PanRightGesture is not null)
                                _gc.PanRightGesture.Action = GestureAction.PictureChange;
                        }
                        else if (trueValue == ReferenceEquals(rdbSource, rdbPanRightPV))
                        {
                            if (_gc.PanRightGesture is not null)
                                _gc.PanRightGesture.Action = GestureAction.SetBit;
                        }
                        else if (trueValue == ReferenceEquals(rdbSource, rdbPanTopPic))
                        {
                            if (_gc.PanTopGesture is not null)
                                _gc.PanTopGesture.Action = GestureAction.PictureChange;
                        }
                        else if (trueValue == ReferenceEquals(rdbSource, rdbPanTopPV))
                        {
                            if (_gc.PanTopGesture is not null)
                                _gc.PanTopGesture.Action = GestureAction.SetBit;
                        }
                        else if (trueValue == ReferenceEquals(rdbSource, rdbPanBottomPic))
                        {
                            if (_gc.PanBottomGesture is not null)
                                _gc.PanBottomGesture.Action = GestureAction.PictureChange;
                        }
                        else if (trueValue == ReferenceEquals(rdbSource, rdbPanBottomPV))
                        {
                            if (_gc.PanBottomGesture is not null)
                                _gc.PanBottomGesture.Action = GestureAction.SetBit;
                        }
                        else if (trueValue == ReferenceEquals(rdbSource, rdbZoomPic))
                        {
                            if (_gc.ZoomGesture is not null)
                                _gc.ZoomGesture.Action = GestureAction.PictureChange;
                        }
                        else if (trueValue == ReferenceEquals(rdbSource, rdbZoomPV))
                        {
                            if (_gc.ZoomGesture is not null)
                                _gc.ZoomGesture.Action = GestureAction.SetBit;
                        }
                        else if (trueValue == ReferenceEquals(rdbSource, rdbRotatePic))
                        {
                            if (_gc.RotateGesture is not null)
                                _gc.RotateGesture.Action = GestureAction.PictureChange;
                        }
                        else if (trueValue == ReferenceEquals(rdbSource, rdbRotatePV))
                        {
                            if (_gc.RotateGesture is not null)
                                _gc.RotateGesture.Action = GestureAction.SetBit;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
            finally
            {
                rdbSource = null;
            }
        }

        private void lstPictures_SelectedIndexChanged(object sender, EventArgs e)
        {
            string tmpStr = null;
            string[] strAry = null;
            bool configExists = false;
            int picNr = 0;
            try
            {
                _gc = null;
                if (lstPictures.SelectedItem is not null)
                {
                    grpGestures.Text = GlobalFile.Language.GetString("*frmGestures_grpGestures") + " [" + lstPictures.SelectedItem.ToString() + "]";
                    tmpStr = lstPictures.SelectedItem.ToString();
                    picNr = ExtractPictureNr(tmpStr);
                    if (picNr > 0)
                    {
                        if (_gestureConfigurations is null)
                            _gestureConfigurations = new List<GestureConfiguration>();
                        int i = 0;
                        int loopTo = _gestureConfigurations.Count - 1;
                        for (i = 0; i <= loopTo; i++)
                        {
                            if (_gestureConfigurations[i] is not null && _gestureConfigurations[i].PicNr == picNr)
                            {
                                configExists = true;
                                ShowGestureConfiguration(_gestureConfigurations[i]);
                                break;
                            }
                        }

                        if (!configExists)
                        {
                            _gestureConfigurations.Add(new GestureConfiguration(picNr));
                            ShowGestureConfiguration(_gestureConfigurations[_gestureConfigurations.Count - 1]);
                        }
                    }
                }
                else
                {
                    grpGestures.Text = GlobalFile.Language.GetString("*frmGestures_grpGestures");
                    grpGestures.Enabled = false;
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
            finally
            {
                tmpStr = null;
                strAry = null;
            }
        }
    }
}
