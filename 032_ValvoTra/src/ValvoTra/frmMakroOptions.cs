/*
 * Dialog that asks whether a macro is inserted with its background and on which layer. The caller
 * reads the InsertWithBackground and Layer properties after the form closes. On load, the form
 * restores its saved state, translates the captions, and fills the layer list. Escape and Enter
 * map to Cancel and OK, and each button only closes the form. The result comes from the
 * DialogResult set on the buttons.
 */
using System;
using System.Windows.Forms;

namespace ValvoTra
{
    public partial class frmMakroOptions
    {
        public frmMakroOptions()
        {
            FormClosing += frmMakroOptions_FormClosing;
            KeyUp += frmMakroOptions_KeyUp;
            Load += frmMakroOptions_Load;
            InitializeComponent();
        }

        private void frmMakroOptions_FormClosing(object sender, FormClosingEventArgs e)
        {
            GlobalFile.SaveFormState(this, "");
        }

        private void frmMakroOptions_KeyUp(object sender, KeyEventArgs e)
        {
            // KeyPreview is on, so these keys arrive here even while the combo box has focus.
            switch (e.KeyCode)
            {
                case Keys.Escape:
                    btnCancel.PerformClick();
                    break;
                case Keys.Enter:
                    btnOK.PerformClick();
                    break;
            }
        }

        private void frmMakroOptions_Load(object sender, EventArgs e)
        {
            GlobalFile.LoadFormState(this, "");
            Text = GlobalFile.Language.GetString("*Field_Macro_Load");
            foreach (Control ctrl in Controls)
            {
                // Each caption is used as the key for its own translation.
                ctrl.Text = GlobalFile.Language.GetString(ctrl.Text);
            }

            // Index 0 is the global entry, and index n holds layer n.
            cmbLayer.Items.AddRange(new[] { GlobalFile.Language.GetString("*Layer_Global"), "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15" });
            cmbLayer.SelectedIndex = 0;
        }

        public bool InsertWithBackground
        {
            get { return chkInsertWithBackground.Checked; }
        }

        public int Layer
        {
            get
            {
                // The global entry returns 0, and "7" parses to 7. No selection or unparsable text
                // also falls through to 0.
                if (cmbLayer.SelectedItem != null && string.Compare(cmbLayer.SelectedItem.ToString(), GlobalFile.Language.GetString("*Layer_Global"), true) == 0)
                    return 0;
                if (cmbLayer.SelectedItem != null)
                {
                    int layer;
                    if (int.TryParse(cmbLayer.SelectedItem.ToString(), out layer))
                        return layer;
                }
                return 0;
            }
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            Close();
        }
    }
}
