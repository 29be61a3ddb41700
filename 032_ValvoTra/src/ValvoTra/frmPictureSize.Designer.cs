namespace ValvoTra {
    partial class frmPictureSize {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            this.grpResolution = new System.Windows.Forms.GroupBox();
            this.Label1 = new System.Windows.Forms.Label();
            this.rdbFormatUser = new System.Windows.Forms.RadioButton();
            this.rdbFormatStandard = new System.Windows.Forms.RadioButton();
            this.txtFormatHeight = new System.Windows.Forms.TextBox();
            this.txtFormatWidth = new System.Windows.Forms.TextBox();
            this.lstFormat = new System.Windows.Forms.ListBox();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnCreatePicture = new System.Windows.Forms.Button();
            this.chkIgnoreBildinBild = new System.Windows.Forms.CheckBox();
            this.chkConvertFields = new System.Windows.Forms.CheckBox();
            this.chkStretchImage = new System.Windows.Forms.CheckBox();
            this.grpOptions = new System.Windows.Forms.GroupBox();
            this.chkConvertContainers = new System.Windows.Forms.CheckBox();
            this.chkIgnoreSymbolSize = new System.Windows.Forms.CheckBox();
            this.grpResolution.SuspendLayout();
            this.grpOptions.SuspendLayout();
            this.SuspendLayout();
            // 
            // grpResolution
            // 
            this.grpResolution.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.grpResolution.Controls.Add(this.Label1);
            this.grpResolution.Controls.Add(this.rdbFormatUser);
            this.grpResolution.Controls.Add(this.rdbFormatStandard);
            this.grpResolution.Controls.Add(this.txtFormatHeight);
            this.grpResolution.Controls.Add(this.txtFormatWidth);
            this.grpResolution.Controls.Add(this.lstFormat);
            this.grpResolution.Location = new System.Drawing.Point(12, 12);
            this.grpResolution.Name = "grpResolution";
            this.grpResolution.Size = new System.Drawing.Size(319, 230);
            this.grpResolution.TabIndex = 3;
            this.grpResolution.TabStop = false;
            // 
            // Label1
            // 
            this.Label1.Location = new System.Drawing.Point(215, 204);
            this.Label1.Name = "Label1";
            this.Label1.Size = new System.Drawing.Size(15, 15);
            this.Label1.TabIndex = 11;
            this.Label1.Text = "X";
            // 
            // rdbFormatUser
            // 
            this.rdbFormatUser.AutoSize = true;
            this.rdbFormatUser.Checked = true;
            this.rdbFormatUser.Location = new System.Drawing.Point(6, 201);
            this.rdbFormatUser.Name = "rdbFormatUser";
            this.rdbFormatUser.Size = new System.Drawing.Size(184, 17);
            this.rdbFormatUser.TabIndex = 10;
            this.rdbFormatUser.TabStop = true;
            this.rdbFormatUser.Text = "*frmProjectWizard_rdbFormatUser";
            this.rdbFormatUser.UseVisualStyleBackColor = true;
            // 
            // rdbFormatStandard
            // 
            this.rdbFormatStandard.AutoSize = true;
            this.rdbFormatStandard.Location = new System.Drawing.Point(6, 22);
            this.rdbFormatStandard.Name = "rdbFormatStandard";
            this.rdbFormatStandard.Size = new System.Drawing.Size(205, 17);
            this.rdbFormatStandard.TabIndex = 9;
            this.rdbFormatStandard.Text = "*frmProjectWizard_rdbFormatStandard";
            this.rdbFormatStandard.UseVisualStyleBackColor = true;
            // 
            // txtFormatHeight
            // 
            this.txtFormatHeight.Location = new System.Drawing.Point(249, 201);
            this.txtFormatHeight.MaxLength = 4;
            this.txtFormatHeight.Name = "txtFormatHeight";
            this.txtFormatHeight.Size = new System.Drawing.Size(60, 20);
            this.txtFormatHeight.TabIndex = 8;
            this.txtFormatHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.txtFormatHeight.Enter += new System.EventHandler(this.txtFormatHeight_Enter);
            // 
            // txtFormatWidth
            // 
            this.txtFormatWidth.Location = new System.Drawing.Point(136, 201);
            this.txtFormatWidth.MaxLength = 4;
            this.txtFormatWidth.Name = "txtFormatWidth";
            this.txtFormatWidth.Size = new System.Drawing.Size(60, 20);
            this.txtFormatWidth.TabIndex = 7;
            this.txtFormatWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.txtFormatWidth.Enter += new System.EventHandler(this.txtFormatWidth_Enter);
            // 
            // lstFormat
            // 
            this.lstFormat.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.lstFormat.FormattingEnabled = true;
            this.lstFormat.Location = new System.Drawing.Point(135, 22);
            this.lstFormat.Name = "lstFormat";
            this.lstFormat.Size = new System.Drawing.Size(174, 173);
            this.lstFormat.TabIndex = 6;
            this.lstFormat.SelectedIndexChanged += new System.EventHandler(this.lstFormat_SelectedIndexChanged);
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnCancel.Image = global::ValvoTra.My.Resources.Resources.btnCancel_24;
            this.btnCancel.Location = new System.Drawing.Point(223, 361);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(108, 29);
            this.btnCancel.TabIndex = 10;
            this.btnCancel.Text = "*btnCancel";
            this.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnCreatePicture
            // 
            this.btnCreatePicture.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnCreatePicture.DialogResult = System.Windows.Forms.DialogResult.None;
            this.btnCreatePicture.Image = global::ValvoTra.My.Resources.Resources.btnOK_24;
            this.btnCreatePicture.Location = new System.Drawing.Point(109, 361);
            this.btnCreatePicture.Name = "btnCreatePicture";
            this.btnCreatePicture.Size = new System.Drawing.Size(108, 29);
            this.btnCreatePicture.TabIndex = 9;
            this.btnCreatePicture.Text = "*frmPictureSize_btnPictureSize";
            this.btnCreatePicture.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnCreatePicture.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnCreatePicture.UseVisualStyleBackColor = true;
            this.btnCreatePicture.Click += new System.EventHandler(this.btnCreatePicture_Click);
            // 
            // chkIgnoreBildinBild
            // 
            this.chkIgnoreBildinBild.AutoSize = true;
            this.chkIgnoreBildinBild.Location = new System.Drawing.Point(6, 69);
            this.chkIgnoreBildinBild.Name = "chkIgnoreBildinBild";
            this.chkIgnoreBildinBild.Size = new System.Drawing.Size(194, 17);
            this.chkIgnoreBildinBild.TabIndex = 12;
            this.chkIgnoreBildinBild.Text = "*frmPictureSize_chkIgnoreBildInBild";
            this.chkIgnoreBildinBild.UseVisualStyleBackColor = true;
            // 
            // chkConvertFields
            // 
            this.chkConvertFields.AutoSize = true;
            this.chkConvertFields.Checked = true;
            this.chkConvertFields.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkConvertFields.Location = new System.Drawing.Point(6, 0);
            this.chkConvertFields.Name = "chkConvertFields";
            this.chkConvertFields.Size = new System.Drawing.Size(184, 17);
            this.chkConvertFields.TabIndex = 13;
            this.chkConvertFields.Text = "*frmPictureSize_chkconvertFields";
            this.chkConvertFields.UseVisualStyleBackColor = true;
            this.chkConvertFields.CheckedChanged += new System.EventHandler(this.chkConvertFields_CheckedChanged);
            // 
            // chkStretchImage
            // 
            this.chkStretchImage.AutoSize = true;
            this.chkStretchImage.Checked = true;
            this.chkStretchImage.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkStretchImage.Location = new System.Drawing.Point(6, 46);
            this.chkStretchImage.Name = "chkStretchImage";
            this.chkStretchImage.Size = new System.Drawing.Size(182, 17);
            this.chkStretchImage.TabIndex = 14;
            this.chkStretchImage.Text = "*frmPictureSize_chkstretchImage";
            this.chkStretchImage.UseVisualStyleBackColor = true;
            // 
            // grpOptions
            // 
            this.grpOptions.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.grpOptions.Controls.Add(this.chkIgnoreSymbolSize);
            this.grpOptions.Controls.Add(this.chkConvertContainers);
            this.grpOptions.Controls.Add(this.chkStretchImage);
            this.grpOptions.Controls.Add(this.chkIgnoreBildinBild);
            this.grpOptions.Controls.Add(this.chkConvertFields);
            this.grpOptions.Location = new System.Drawing.Point(12, 239);
            this.grpOptions.Name = "grpOptions";
            this.grpOptions.Size = new System.Drawing.Size(319, 116);
            this.grpOptions.TabIndex = 11;
            this.grpOptions.TabStop = false;
            // 
            // chkConvertContainers
            // 
            this.chkConvertContainers.AutoSize = true;
            this.chkConvertContainers.Location = new System.Drawing.Point(6, 23);
            this.chkConvertContainers.Name = "chkConvertContainers";
            this.chkConvertContainers.Size = new System.Drawing.Size(207, 17);
            this.chkConvertContainers.TabIndex = 15;
            this.chkConvertContainers.Text = "*frmPictureSize_chkconvertContainers";
            this.chkConvertContainers.UseVisualStyleBackColor = true;
            // 
            // chkIgnoreSymbolSize
            // 
            this.chkIgnoreSymbolSize.AutoSize = true;
            this.chkIgnoreSymbolSize.Checked = true;
            this.chkIgnoreSymbolSize.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkIgnoreSymbolSize.Location = new System.Drawing.Point(6, 92);
            this.chkIgnoreSymbolSize.Name = "chkIgnoreSymbolSize";
            this.chkIgnoreSymbolSize.Size = new System.Drawing.Size(205, 17);
            this.chkIgnoreSymbolSize.TabIndex = 16;
            this.chkIgnoreSymbolSize.Text = "*frmPictureSize_chkIgnoreSymbolSize";
            this.chkIgnoreSymbolSize.UseVisualStyleBackColor = true;
            // 
            // frmPictureSize
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(222)))), ((int)(((byte)(222)))), ((int)(((byte)(222)))));
            this.ClientSize = new System.Drawing.Size(338, 395);
            this.Controls.Add(this.grpOptions);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnCreatePicture);
            this.Controls.Add(this.grpResolution);
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.MinimumSize = new System.Drawing.Size(346, 429);
            this.Name = "frmPictureSize";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.Text = "*frmPictureSize";
            this.grpResolution.ResumeLayout(false);
            this.grpResolution.PerformLayout();
            this.grpOptions.ResumeLayout(false);
            this.grpOptions.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        internal System.Windows.Forms.GroupBox grpResolution;
        internal System.Windows.Forms.Label Label1;
        internal System.Windows.Forms.RadioButton rdbFormatUser;
        internal System.Windows.Forms.RadioButton rdbFormatStandard;
        internal System.Windows.Forms.TextBox txtFormatHeight;
        internal System.Windows.Forms.TextBox txtFormatWidth;
        internal System.Windows.Forms.ListBox lstFormat;
        internal System.Windows.Forms.Button btnCancel;
        internal System.Windows.Forms.Button btnCreatePicture;
        internal System.Windows.Forms.CheckBox chkStretchImage;
        internal System.Windows.Forms.CheckBox chkConvertFields;
        internal System.Windows.Forms.CheckBox chkIgnoreBildinBild;
        internal System.Windows.Forms.GroupBox grpOptions;
        internal System.Windows.Forms.CheckBox chkConvertContainers;
        internal System.Windows.Forms.CheckBox chkIgnoreSymbolSize;
    }
}
