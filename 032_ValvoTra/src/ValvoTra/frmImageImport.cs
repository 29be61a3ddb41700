/*
 * Dialog that lets the user choose an image import mode. The choices are AdjustSelection, or
 * fitting the image to the selection with an option to keep the aspect ratio along X or Y. Two
 * top-level radio buttons, a check box and an X/Y radio pair hold the choice, which callers read
 * back through ImageMode or the three bool properties. CheckedChanged handlers enable the
 * dependent controls only while they apply: the group while fitting is chosen, and X/Y while the
 * ratio is kept. Load restores the saved window state, sets the icon and translates the captions.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;

namespace ValvoTra
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public class frmImageImport : System.Windows.Forms.Form
    {
        // Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
        [DebuggerNonUserCode()]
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

        // Wird vom Windows Form-Designer benötigt.
        private System.ComponentModel.IContainer components;

        // HINWEIS: Das folgende Verfahren ist für den Windows Form-Designer erforderlich.
        // Es kann mit dem Windows Form-Designer modifiziert werden.
        // Verwenden Sie nicht den Code-Editor zur Bearbeitung.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.lblDescription = new System.Windows.Forms.Label();
            this.btnOK = new System.Windows.Forms.Button();
            this.chkKeepAspectRatio = new System.Windows.Forms.CheckBox();
            this.rdbX = new System.Windows.Forms.RadioButton();
            this.rdbY = new System.Windows.Forms.RadioButton();
            this.rdbAdjustSelection = new System.Windows.Forms.RadioButton();
            this.grpAdjustImage = new System.Windows.Forms.GroupBox();
            this.rdbFitImage = new System.Windows.Forms.RadioButton();
            this.grpAdjustImage.SuspendLayout();
            this.SuspendLayout();
            //
            // lblDescription
            //
            this.lblDescription.Location = new System.Drawing.Point(7, 9);
            this.lblDescription.Name = "lblDescription";
            this.lblDescription.Size = new System.Drawing.Size(242, 50);
            this.lblDescription.TabIndex = 0;
            this.lblDescription.Text = "Label1";
            //
            // btnOK
            //
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOK.Image = global::ValvoTra.My.Resources.Resources.btnOK_24;
            this.btnOK.Location = new System.Drawing.Point(141, 188);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(108, 29);
            this.btnOK.TabIndex = 3;
            this.btnOK.Text = "*btnOK";
            this.btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnOK.UseVisualStyleBackColor = true;
            //
            // chkKeepAspectRatio
            //
            this.chkKeepAspectRatio.Location = new System.Drawing.Point(13, 19);
            this.chkKeepAspectRatio.Name = "chkKeepAspectRatio";
            this.chkKeepAspectRatio.Size = new System.Drawing.Size(224, 17);
            this.chkKeepAspectRatio.TabIndex = 4;
            this.chkKeepAspectRatio.Text = "*frmImageImport_chkKeepAspectRatio";
            this.chkKeepAspectRatio.UseVisualStyleBackColor = true;
            //
            // rdbX
            //
            this.rdbX.Checked = true;
            this.rdbX.Enabled = false;
            this.rdbX.Location = new System.Drawing.Point(31, 42);
            this.rdbX.Name = "rdbX";
            this.rdbX.Size = new System.Drawing.Size(96, 17);
            this.rdbX.TabIndex = 5;
            this.rdbX.TabStop = true;
            this.rdbX.Text = "*frmImageImport_rdbKeepX";
            this.rdbX.UseVisualStyleBackColor = true;
            //
            // rdbY
            //
            this.rdbY.Enabled = false;
            this.rdbY.Location = new System.Drawing.Point(31, 65);
            this.rdbY.Name = "rdbY";
            this.rdbY.Size = new System.Drawing.Size(96, 17);
            this.rdbY.TabIndex = 6;
            this.rdbY.Text = "*frmImageImport_rdbKeepY";
            this.rdbY.UseVisualStyleBackColor = true;
            //
            // rdbAdjustSelection
            //
            this.rdbAdjustSelection.AutoSize = true;
            this.rdbAdjustSelection.Checked = true;
            this.rdbAdjustSelection.Location = new System.Drawing.Point(10, 62);
            this.rdbAdjustSelection.Name = "rdbAdjustSelection";
            this.rdbAdjustSelection.Size = new System.Drawing.Size(195, 17);
            this.rdbAdjustSelection.TabIndex = 8;
            this.rdbAdjustSelection.TabStop = true;
            this.rdbAdjustSelection.Text = "*frmImageImport_rdbAdjustSelection";
            this.rdbAdjustSelection.UseVisualStyleBackColor = true;
            //
            // grpAdjustImage
            //
            this.grpAdjustImage.Controls.Add(this.chkKeepAspectRatio);
            this.grpAdjustImage.Controls.Add(this.rdbX);
            this.grpAdjustImage.Controls.Add(this.rdbY);
            this.grpAdjustImage.Enabled = false;
            this.grpAdjustImage.Location = new System.Drawing.Point(6, 89);
            this.grpAdjustImage.Name = "grpAdjustImage";
            this.grpAdjustImage.Size = new System.Drawing.Size(243, 93);
            this.grpAdjustImage.TabIndex = 8;
            this.grpAdjustImage.TabStop = false;
            //
            // rdbFitImage
            //
            this.rdbFitImage.AutoSize = true;
            this.rdbFitImage.Location = new System.Drawing.Point(10, 85);
            this.rdbFitImage.Name = "rdbFitImage";
            this.rdbFitImage.Size = new System.Drawing.Size(162, 17);
            this.rdbFitImage.TabIndex = 9;
            this.rdbFitImage.Text = "*frmImageImport_rdbFitImage";
            this.rdbFitImage.UseVisualStyleBackColor = true;
            //
            // frmImageImport
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
            this.ClientSize = new System.Drawing.Size(256, 223);
            this.Controls.Add(this.rdbFitImage);
            this.Controls.Add(this.grpAdjustImage);
            this.Controls.Add(this.rdbAdjustSelection);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.lblDescription);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmImageImport";
            this.ShowInTaskbar = false;
            this.Text = "*frmImageImport";
            this.grpAdjustImage.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        internal virtual Label lblDescription { get; set; }
        internal virtual Button btnOK { get; set; }

        /// <summary>
        /// Wired during InitializeComponent, so the handler is already attached when the
        /// four-argument constructor sets Checked, and that assignment updates the X/Y enabling.
        /// </summary>
        internal virtual CheckBox chkKeepAspectRatio
        {
            get
            {
                return _chkKeepAspectRatio;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler ChkKeepAspectRatio_CheckedChanged = chkKeepAspectRatio_CheckedChanged;
                if (_chkKeepAspectRatio != null)
                {
                    _chkKeepAspectRatio.CheckedChanged -= ChkKeepAspectRatio_CheckedChanged;
                }

                _chkKeepAspectRatio = value;
                if (_chkKeepAspectRatio != null)
                {
                    _chkKeepAspectRatio.CheckedChanged += ChkKeepAspectRatio_CheckedChanged;
                }
            }
        }
        private CheckBox _chkKeepAspectRatio;

        internal virtual RadioButton rdbX { get; set; }
        internal virtual RadioButton rdbY { get; set; }
        internal virtual RadioButton rdbAdjustSelection { get; set; }
        internal virtual GroupBox grpAdjustImage { get; set; }

        /// <summary>
        /// Wired during InitializeComponent like the check box, so the constructor's
        /// rdbFitImage.Checked = true already enables grpAdjustImage.
        /// </summary>
        internal virtual RadioButton rdbFitImage
        {
            get
            {
                return _rdbFitImage;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler RdbFitImage_CheckedChanged = rdbFitImage_CheckedChanged;
                if (_rdbFitImage != null)
                {
                    _rdbFitImage.CheckedChanged -= RdbFitImage_CheckedChanged;
                }

                _rdbFitImage = value;
                if (_rdbFitImage != null)
                {
                    _rdbFitImage.CheckedChanged += RdbFitImage_CheckedChanged;
                }
            }
        }
        private RadioButton _rdbFitImage;

        private void frmImageImport_FormClosing(object sender, FormClosingEventArgs e)
        {
            GlobalFile.SaveFormState(this);
        }

        private void frmImageImport_Load(object sender, EventArgs e)
        {
            GlobalFile.LoadFormState(this);
            // The window icon is built from a bitmap resource through its icon handle.
            this.Icon = Icon.FromHandle(My.Resources.Resources._16x16_0027_Symbolbibliothek_1.GetHicon());
            Text = GlobalFile.Language.GetString(Text);
            // Translates the form's direct controls and one level of their children, which reaches
            // the check box and X/Y buttons inside grpAdjustImage. The description passed to the
            // constructor also goes through GetString here.
            foreach (Control con in this.Controls)
            {
                con.Text = GlobalFile.Language.GetString(con.Text);
                foreach (Control c in con.Controls)
                {
                    c.Text = GlobalFile.Language.GetString(c.Text);
                }
            }
        }

        /// <summary>
        /// Keeps the designer defaults: AdjustSelection checked, aspect ratio off, X preselected,
        /// and the group and X/Y buttons disabled.
        /// </summary>
        public frmImageImport(string desc)
        {
            FormClosing += new System.Windows.Forms.FormClosingEventHandler(frmImageImport_FormClosing);
            Load += new System.EventHandler(frmImageImport_Load);

            InitializeComponent();
            lblDescription.Text = desc;
        }

        public frmImageImport(string desc, bool adjustSelection, bool KeepAspectRatio, bool WidthHeight)
        {
            FormClosing += new System.Windows.Forms.FormClosingEventHandler(frmImageImport_FormClosing);
            Load += new System.EventHandler(frmImageImport_Load);

            InitializeComponent();
            lblDescription.Text = desc;
            // rdbAdjustSelection and rdbFitImage share the form as their container, so checking
            // one clears the other and fires rdbFitImage_CheckedChanged.
            if (adjustSelection)
            {
                rdbAdjustSelection.Checked = true;
            }
            else
            {
                rdbFitImage.Checked = true;
            }

            // CheckedChanged fires only on a change. True enables rdbX and rdbY; false leaves them
            // disabled as the designer set them.
            chkKeepAspectRatio.Checked = KeepAspectRatio;
            // rdbX and rdbY share grpAdjustImage, so checking one clears the other; WidthHeight
            // true selects X.
            if (WidthHeight)
            {
                rdbX.Checked = true;
            }
            else
            {
                rdbY.Checked = true;
            }
        }

        /// <summary>
        /// Resolution order, for example: fit chosen, ratio kept and Y checked gives
        /// FitImageToSelectionKeepAspectRatioY. With AdjustSelection checked, the check box and X/Y
        /// state are ignored even if they are still set.
        /// </summary>
        public ImageImportMode ImageMode
        {
            get
            {
                if (rdbAdjustSelection.Checked)
                {
                    return ImageImportMode.AdjustSelection;
                }

                if (chkKeepAspectRatio.Checked)
                {
                    if (rdbY.Checked)
                    {
                        return ImageImportMode.FitImageToSelectionKeepAspectRatioY;
                    }
                    else
                    {
                        return ImageImportMode.FitImageToSelectionKeepAspectRatioX;
                    }
                }
                else
                {
                    return ImageImportMode.FitImageToSelection;
                }
            }
        }

        /// <summary>
        /// These three raw states match, in order, the adjustSelection, KeepAspectRatio and
        /// WidthHeight parameters of the four-argument constructor, so a stored choice can reopen
        /// the dialog unchanged.
        /// </summary>
        public bool AdjustSelection
        {
            get
            {
                return rdbAdjustSelection.Checked;
            }
        }

        public bool KeepAspectRatio
        {
            get
            {
                return chkKeepAspectRatio.Checked;
            }
        }

        public bool WidthHeight
        {
            get
            {
                return rdbX.Checked;
            }
        }

        private void rdbFitImage_CheckedChanged(object sender, EventArgs e)
        {
            // This handler also runs when checking rdbAdjustSelection clears rdbFitImage, which
            // disables the group again.
            grpAdjustImage.Enabled = rdbFitImage.Checked;
        }

        private void chkKeepAspectRatio_CheckedChanged(object sender, System.EventArgs e)
        {
            CheckBox chk = chkKeepAspectRatio;
            // Only the enabling follows the check box; rdbX and rdbY keep their Checked state
            // while disabled.
            rdbX.Enabled = chk.Checked;
            rdbY.Enabled = chk.Checked;
        }
    }
}
