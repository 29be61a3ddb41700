/*
 * Dialog for choosing how a picture is called: previous ("-1"), back ("-2") or forward ("-3"),
 * picture-in-picture ("BiB" plus a 0-based index), or an absolute 0-based index. The constructor
 * lists the project pictures and preselects the mode and entry from the incoming call string. A
 * list click or one of the three relative buttons stores the result in Aufruf, sets DialogResult
 * to OK and closes. On load, captions are translated through the language table.
 */
using System;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public partial class frmBildaufruf : Form
    {
        private int picNr;

        /// <summary>
        /// Result string read through Aufruf; it stays null if the dialog is closed with Escape or
        /// before any choice.
        /// </summary>
        private string m_Aufruf;

        public frmBildaufruf(string aufruf)
        {
            this.Load += new EventHandler(this.frmBildaufruf_Load);
            this.KeyUp += new KeyEventHandler(this.frmBildaufruf_KeyUp);
            this.InitializeComponent();
            int index = 0;
            if(GlobalFile.glbProject.Projectname != null)
            {
                // Scans slots 0 to 9998 but adds only slots that have a background picture, so
                // list positions differ from slot indexes; each entry starts with the 1-based slot
                // number as four digits, e.g. slot 4 named "Tank" gives "0005 Tank".
                do
                {
                    if(GlobalFile.glbProject.BildBackgroundPicture[index] != null)
                    {
                        string text = Strings.Format((index + 1), "0000");
                        if(GlobalFile.glbProject.BildNamen[index].Length > 0)
                        {
                            text = Strings.Format((index + 1), "0000") + " " + GlobalFile.glbProject.BildNamen[index];
                        }
                        this.lstPicture.Items.Add(text);
                    }
                    checked { ++index; }
                }
                while(index <= 9998);
            }
            // The three relative codes need no list entry, so the list is disabled for them.
            if(Operators.CompareString(aufruf, "-1", false) == 0)
            {
                this.rdbPrevious.Checked = true;
                this.lstPicture.Enabled = false;
            }
            else if(Operators.CompareString(aufruf, "-2", false) == 0)
            {
                this.rdbPictureBack.Checked = true;
                this.lstPicture.Enabled = false;
            }
            else if(Operators.CompareString(aufruf, "-3", false) == 0)
            {
                this.rdbPictureForward.Checked = true;
                this.lstPicture.Enabled = false;
            }
            else if(aufruf.ToLower().StartsWith("bib"))
            {
                this.rdbBildInBild.Checked = true;
                this.lstPicture.Enabled = true;
                // The prefix check ignores case; the suffix is a 0-based index turned back into
                // the entry prefix, e.g. "BiB4" finds "0005". A non-numeric suffix throws, and no
                // match gives -1, which clears the selection.
                this.lstPicture.SelectedIndex = this.lstPicture.FindString(Strings.Format(checked(Conversions.ToInteger(aufruf.Substring(3)) + 1), "0000"));
            }
            else if(int.TryParse(aufruf, out this.picNr))
            {
                this.rdbBildnrAbsolut.Checked = true;
                this.lstPicture.Enabled = true;
                this.lstPicture.SelectedIndex = this.lstPicture.FindString(Strings.Format(checked(Conversions.ToInteger(aufruf) + 1), "0000"));
            }
        }

        public string Aufruf
        {
            get
            {
                return this.m_Aufruf;
            }
        }

        private void rdbBildInBild_Click(object sender, EventArgs e)
        {
            this.lstPicture.Enabled = true;
            this.lstPicture.Focus();
        }

        private void rdbBildnrAbsolut_Click(object sender, EventArgs e)
        {
            this.lstPicture.Enabled = true;
            this.lstPicture.Focus();
        }

        private void lstPicture_Click(object sender, EventArgs e)
        {
            if(this.lstPicture.SelectedItem != null)
            {
                if(this.rdbBildInBild.Checked)
                {
                    // Reverses the list format: the first four characters minus 1 give the slot
                    // index, e.g. "0005 Tank" becomes "BiB4".
                    this.m_Aufruf = "BiB" + (Conversion.Val(Conversions.ToDouble(this.lstPicture.SelectedItem.ToString().Substring(0, 4)) - 1.0)).ToString();
                }
                else if(this.rdbBildnrAbsolut.Checked)
                {
                    this.m_Aufruf = (Conversion.Val(Conversions.ToDouble(this.lstPicture.SelectedItem.ToString().Substring(0, 4)) - 1.0)).ToString();
                }
                else
                {
                    this.m_Aufruf = (Conversion.Val(Conversions.ToDouble(this.lstPicture.SelectedItem.ToString().Substring(0, 4)) - 1.0)).ToString();
                }
                this.DialogResult = DialogResult.OK;
                this.Close();
            }
        }

        /// <summary>
        /// Bound to MouseClick, so only a mouse click returns the code and closes at once.
        /// </summary>
        private void rdbPrevious_MouseClick(object sender, MouseEventArgs e)
        {
            this.lstPicture.Enabled = false;
            this.m_Aufruf = "-1";
            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        private void rdbPictureBack_MouseClick(object sender, MouseEventArgs e)
        {
            this.lstPicture.Enabled = false;
            this.m_Aufruf = "-2";
            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        private void rdbPictureForward_MouseClick(object sender, MouseEventArgs e)
        {
            this.lstPicture.Enabled = false;
            this.m_Aufruf = "-3";
            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        /// <summary>
        /// KeyPreview is set in the designer, so Escape works from any control; it closes without
        /// setting DialogResult or Aufruf.
        /// </summary>
        private void frmBildaufruf_KeyUp(object sender, KeyEventArgs e)
        {
            if(e.KeyCode == Keys.Escape)
            {
                this.Close();
            }
        }

        private void frmBildaufruf_Load(object sender, EventArgs e)
        {
            // Designer texts such as "*Bildaufruf" serve as keys into the language table; the loop
            // covers only top-level controls.
            this.Text = GlobalFile.Language.GetString(this.Text);
            foreach(Control control in this.Controls)
            {
                control.Text = GlobalFile.Language.GetString(control.Text);
            }
        }
    }
}
