/*
 * Shows a dialog for choosing a picture size, either typed into two text boxes or picked from a
 * list of preset resolutions, along with several option checkboxes. The caller passes the starting
 * size to the constructor, shows the dialog, and after an OK result reads getSize and the option
 * properties. The Load handler restores the saved form state, translates the control texts and
 * fills the list. btnCreatePicture parses the current choice into newSize and closes with OK. The
 * focus and selection handlers keep the radio buttons in step with whichever input the user last
 * touched.
 */
using Microsoft.VisualBasic;
using System;

namespace ValvoTra
{
    public partial class frmPictureSize : System.Windows.Forms.Form
    {
        private System.Drawing.Size newSize;
        private bool _allPictures;
        /// <summary>
        /// When allPictures is false, the picture-in-picture and container options stay disabled.
        /// chkConvertFields_CheckedChanged also leaves containers disabled in that case.
        /// </summary>
        public frmPictureSize(System.Drawing.Size s, bool allPictures = false)
        {
            FormClosing += frmPictureSize_FormClosing;
            HelpRequested += frmPictureSize_HelpRequested;
            KeyUp += frmPictureSize_KeyUp;
            Load += frmPictureSize_Load;
            InitializeComponent();
            _allPictures = allPictures;
            chkIgnoreBildinBild.Enabled = allPictures;
            chkConvertContainers.Enabled = allPictures;

            newSize = s;
        }

        private void frmPictureSize_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
        {
            GlobalFile.SaveFormState(this, "");
        }

        private void frmPictureSize_HelpRequested(object sender, System.Windows.Forms.HelpEventArgs hlpevent)
        {
            GlobalFile.CallHelp(this, 1570);
        }

        private void frmPictureSize_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            // KeyPreview is set on the form, so Escape reaches this handler even while a child
            // control has focus. Closing here leaves the DialogResult without OK.
            if (e.KeyCode == System.Windows.Forms.Keys.Escape)
            {
                Close();
            }
        }

        private void frmPictureSize_Load(object sender, EventArgs e)
        {
            GlobalFile.LoadFormState(this, "");

            this.Text = GlobalFile.Language.GetString("*frmPictureSize");
            // Translation reaches only two levels: the form's own controls and their direct
            // children. The designer texts are language keys such as "*btnCancel".
            foreach (System.Windows.Forms.Control ctl in this.Controls)
            {
                ctl.Text = GlobalFile.Language.GetString(ctl.Text);
                foreach (System.Windows.Forms.Control ctl2 in ctl.Controls)
                {
                    ctl2.Text = GlobalFile.Language.GetString(ctl2.Text);
                }
            }
            lstFormat.Items.Clear();
            // Each item is a BildAuflösungen entry, a space, then the translated pixel word.
            // btnCreatePicture parses this exact format back into a size.
            for (int i = 0, loopTo = GlobalFile.BildAuflösungen.Length - 1; i <= loopTo; i++)
                lstFormat.Items.Add(GlobalFile.BildAuflösungen[i] + " " + GlobalFile.Language.GetString("*Pixel"));

            // These boxes show the size passed to the constructor, filled in after LoadFormState
            // has run.
            txtFormatWidth.Text = newSize.Width.ToString();
            txtFormatHeight.Text = newSize.Height.ToString();
        }

        private void btnCreatePicture_Click(object sender, EventArgs e)
        {
            // Any parse failure, or standard mode with no list item selected, keeps the dialog
            // open: no OK result and no change flag, and the entry can be corrected. Only a
            // complete size closes it with OK (the button itself sets no result).
            try
            {
                // MaxLength 4 limits typed values to at most 9999. Empty or non-numeric text makes
                // Convert.ToInt32 throw, which the catch below handles.
                if (rdbFormatUser.Checked == true)
                {
                    newSize.Width = System.Convert.ToInt32(txtFormatWidth.Text);
                    newSize.Height = System.Convert.ToInt32(txtFormatHeight.Text);
                }

                if (rdbFormatStandard.Checked == true)
                {
                    // For example, with an item "800x600 Pixel": Mittelpunkt is 3 and endPixel is
                    // 8, the index of the first character of the pixel word. Val("800") gives a
                    // width of 800. Substring(4, 5) is "600 P", and Val reads it as 600, stopping
                    // at the letter.
                    int Mittelpunkt = lstFormat.SelectedItem.ToString().IndexOf("x");

                    int endPixel = lstFormat.SelectedItem.ToString().IndexOf(GlobalFile.Language.GetString("*Pixel")[0]);
                    newSize.Width = Convert.ToInt32(Math.Round(Conversion.Val(lstFormat.SelectedItem.ToString().Substring(0, Mittelpunkt))));
                    newSize.Height = Convert.ToInt32(Math.Round(Conversion.Val(lstFormat.SelectedItem.ToString().Substring(Mittelpunkt + 1, endPixel - Mittelpunkt))));
                }
            }
            catch (Exception ex)
            {
                return;
            }

            // The change flag is set after parsing, so it is raised even when the size stays
            // unchanged.
            GlobalFile.SetChangeFlag(true);
            DialogResult = System.Windows.Forms.DialogResult.OK;
            Close();
        }

        private void lstFormat_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Picking a list entry switches to standard mode, so the list selection wins when OK
            // is pressed.
            rdbFormatStandard.Checked = true;
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Holds the parsed size once the dialog has returned OK.
        /// </summary>
        public System.Drawing.Size getSize
        {
            get
            {
                return newSize;
            }
        }

        public bool IgnoreBildInBild
        {
            get
            {
                return chkIgnoreBildinBild.Checked;
            }
        }

        public bool IgnoreSymbolSize
        {
            get
            {
                return chkIgnoreSymbolSize.Checked;
            }
        }

        public bool ConvertContainers
        {
            get
            {
                return chkConvertContainers.Checked;
            }
        }

        public bool ConvertFields
        {
            get
            {
                return chkConvertFields.Checked;
            }
        }

        public bool StretchImage
        {
            get
            {
                return chkStretchImage.Checked;
            }
        }

        private void txtFormatHeight_Enter(object sender, EventArgs e)
        {
            // Focusing either text box switches back to user mode.
            rdbFormatUser.Checked = true;
        }

        private void txtFormatWidth_Enter(object sender, EventArgs e)
        {
            rdbFormatUser.Checked = true;
        }

        private void chkConvertFields_CheckedChanged(object sender, EventArgs e)
        {
            if (_allPictures)
                chkConvertContainers.Enabled = chkConvertFields.Checked;
        }
    }
}
