/*
 * A small dialog asks for either free text or a whole number, chosen by the mode passed to the
 * constructor, and hands the result back through getValue. Mode 0 shows the text box and blocks
 * characters that are invalid in file names. Any other mode shows the numeric box, whose default
 * value can be applied later by SetMinMax once the range is known. Window state is loaded and
 * saved through GlobalFile, and Enter or OK closes the dialog.
 */
using System;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    [DesignerGenerated()]
    public partial class frmNumberName : Form
    {
        private byte m_mode;
        private int m_width;
        /// <summary>
        /// Holds the parsed default so SetMinMax can apply it after changing the range; it stays 0
        /// when the default is not an integer.
        /// </summary>
        private int m_vorgabe;
        private char[] invalidChars;
        public frmNumberName(string text, byte mode, string Vorgabe = "")
        {
            InitializeComponent();
            // -1 marks that SetWidth was not called, so the saved or designed width is kept.
            m_width = -1;
            this.FormClosing += frmNumberName_FormClosing;
            this.Load += frmNumberName_Load;
            this.m_mode = mode;
            this.Text = text;

            if (mode == 0)
            {
                this.txtInput.Visible = true;
                this.txtInput.Text = Vorgabe;
            }
            else
            {
                this.nudInput.Visible = true;
                int tmp;
                if (int.TryParse(Vorgabe, out tmp))
                {
                    // The default is applied only when it fits the current range. With the
                    // standard 0 to 100 range, a default of 250 waits in m_vorgabe until a call
                    // such as SetMinMax(0, 500) sets it.
                    if (new decimal(tmp) >= this.nudInput.Minimum && new decimal(tmp) <= this.nudInput.Maximum)
                        this.nudInput.Value = new decimal(tmp);
                    this.m_vorgabe = tmp;
                }
                else
                {
                    this.nudInput.Value = 0;
                }
            }

            invalidChars = System.IO.Path.GetInvalidFileNameChars();

        }

        private void frmNumberName_FormClosing(object sender, FormClosingEventArgs e)
        {
            GlobalFile.SaveFormState(this);
        }

        private void frmNumberName_Load(object sender, EventArgs e)
        {
            GlobalFile.LoadFormState(this);
            // Runs after LoadFormState, so a width from SetWidth overrides the saved one; SetWidth
            // has to be called before the form loads.
            if (m_width != -1)
                this.Width = m_width;
            this.btnOK.Text = GlobalFile.Language.GetString(this.btnOK.Text);
            this.nudInput.Focus();
            // Selects the whole number, for example two characters for 42, so typing replaces it.
            this.nudInput.Select(0, this.nudInput.Value.ToString().Length);
        }

        public void SetWidth(int width)
        {
            this.m_width = width;
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        public void SetMinMax(int min, int max)
        {
            var withBlock = this.nudInput;
            withBlock.Minimum = new decimal(min);
            withBlock.Maximum = new decimal(max);
            // Reapplies the constructor default only if it lies inside the new bounds; otherwise
            // the value left after the bounds change stays.
            if (new decimal(m_vorgabe) >= withBlock.Minimum && new decimal(m_vorgabe) <= withBlock.Maximum)
                withBlock.Value = new decimal(m_vorgabe);
        }


        public string getValue
        {
            get
            {
                switch (this.m_mode)
                {
                    case 0:
                        {
                            return this.txtInput.Text;
                        }

                    default:
                        {
                            return this.nudInput.Value.ToString();
                        }
                }
            }
        }
        private void txtInput_KeyPress(System.Object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            if (e.KeyChar == '\r')
            {
                DialogResult = DialogResult.OK;
                Close();
            }
            else if ((Array.IndexOf(invalidChars, e.KeyChar) != -1) && e.KeyChar != 8)
            {
                e.Handled = true;
            }
        }

        private void nudInput_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (e.KeyChar == '\r')
            {
                DialogResult = DialogResult.OK;
                Close();
            }
        }

    }
}
