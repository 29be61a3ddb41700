/*
 * Lets the user pick one global name from the shared GlobalFile.h_GlobalNames table and returns it
 * through GlobalName together with the form's DialogResult. FillListBox first calls
 * GlobalFile.GenerateGlobalNameHastable and then lists the Name of every entry. The designer marks
 * the list as Sorted, so names appear alphabetically. Button1 or a double-click accepts the
 * selection with OK, and Button2 clears GlobalName and cancels. Captions are translated and the
 * window position restored on load, and the position is saved on closing.
 */
using System;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public partial class Script_frm_GlobalNamenListe : System.Windows.Forms.Form
    {
        public Script_frm_GlobalNamenListe()
        {
            Load += Script_frm_GlobalNamenListe_Load;
            FormClosing += Script_frm_GlobalNamenListe_FormClosing;
            // GlobalName reads and writes m_Filename; starting it at "" keeps GlobalName empty
            // until a choice is accepted.
            m_Filename = "";
            InitializeComponent();
        }


        // Gewählter Globalname
        private string m_Filename;
        public string GlobalName
        {
            get
            {
                return m_Filename;
            }

            set
            {
                m_Filename = value;
            }
        }

        // Füllt die Listbox mit Datensätzen
        public void FillListBox()
        {
            {
                // A local variable is needed because a ref argument must be a variable, and this
                // cannot be passed by ref.
                System.Windows.Forms.Form withBlock = this;
                GlobalFile.GenerateGlobalNameHastable(ref withBlock);
            }
            // The list is cleared only after the call above, so each call replaces it with the
            // current content of h_GlobalNames.
            ListBox1.Items.Clear();
            {
                var withBlock1 = ListBox1;
                GlobalFile.h_GlobalNames_Entry Entry;
                foreach (GlobalFile.h_GlobalNames_Entry currentEntry in GlobalFile.h_GlobalNames.Values)
                {
                    Entry = currentEntry;
                    // Only Name is shown, so two entries with the same Name appear twice and
                    // cannot be told apart.
                    withBlock1.Items.Add(Entry.Name);
                }
            }
        }

        // Übernimmt den gewählten Globalnamen
        private void Button1_Click(object sender, EventArgs e)
        {
            // With nothing selected the click does nothing and the dialog stays open.
            if (ListBox1.SelectedItem is not null)
            {
                GlobalName = ListBox1.SelectedItem.ToString();
                this.DialogResult = System.Windows.Forms.DialogResult.OK;
                this.Close();
            }
        }

        // Wird durch einen Doppelklick auf Globalname aufgerufen und übernimmt den Globalnamen
        private void ListBox1_DoubleClick(object sender, EventArgs e)
        {
            // Same rule as Button1: a double-click without a selection leaves the dialog open.
            if (ListBox1.SelectedItem is not null)
            {
                GlobalName = ListBox1.SelectedItem.ToString();
                DialogResult = DialogResult.OK;
                Close();
            }
        }

        private void ListBox1_SelectedIndexChanged(object sender, EventArgs e)
        {
        }

        private void Button2_Click(object sender, EventArgs e)
        {
            // Clearing GlobalName makes a cancelled dialog return "" even if a name was picked
            // earlier.
            GlobalName = "";
            this.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.Close();
        }

        // Pixelposition speichern beim Beenden der Form
        private void Script_frm_GlobalNamenListe_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Saves the window position so the next Load can restore it.
            GlobalFile.SaveFormState(this, "");
        }

        // Form laden
        private void Script_frm_GlobalNamenListe_Load(object sender, EventArgs e)
        {
            // Alle Bezeichner übersetzen
            Text = GlobalFile.Language.GetString(Text);
            foreach (Control ctrl in this.Controls)
            {
                {
                    var withBlock = ctrl;
                    // Only the form, its direct controls and their direct children are translated;
                    // deeper controls keep their designer text.
                    withBlock.Text = GlobalFile.Language.GetString(withBlock.Text);
                    foreach (Control ctrl1 in withBlock.Controls)
                    {
                        {
                            var withBlock1 = ctrl1;
                            withBlock1.Text = GlobalFile.Language.GetString(withBlock1.Text);
                        }
                    }
                }
            }

            // Pixelposition laden
            GlobalFile.LoadFormState(this, "");
        }
    }
}
