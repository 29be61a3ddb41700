/*
 * Shows the .sci script files of a folder as a list of bare names and lets the user pick one,
 * returning the choice through FileName and the form's DialogResult. The caller fills the list
 * with FillListBox before showing the form. The ListBox and button handlers, attached by the
 * designer, then set FileName on selection or double-click and close the form with OK or Cancel.
 * On load every caption is passed through GlobalFile.Language and the saved window position is
 * restored. On closing the position is saved again.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public partial class SCRIPT_FRM_LOAD : System.Windows.Forms.Form
    {
        /// <summary>
        /// Load and FormClosing are hooked here; the list and button handlers are attached by the
        /// designer property setters when InitializeComponent assigns the controls.
        /// </summary>
        public SCRIPT_FRM_LOAD()
        {
            Load += frm_Script_LOAD_Load;
            FormClosing += SCRIPT_FRM_LOAD_FormClosing;
            m_Filename = "";
            // Dieser Aufruf ist für den Designer erforderlich.
            InitializeComponent();
        }

        // Für Rückgabe des ausgesuchten Files
        private string m_Filename;

        /// <summary>
        /// Holds the name without folder or extension, for example "Pump" for "Scripts\Pump.sci",
        /// so the caller must add the folder and ".sci" to open the file; it stays "" until an item
        /// is selected.
        /// </summary>
        public string FileName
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


        // Füllt die Listbox mit den Scriptdateien aus dem angegebenen Verzeichnis
        public void FillListBox(string Pfad)
        {
            // Clearing first means repeated calls replace the list rather than append to it.
            ListBox1.Items.Clear();

            // Alle Dateien aus dem Verzeichnis holen
            string[] Files = Directory.GetFiles(Pfad, "*.sci");
            int t = 0;
            {
                var withBlock = ListBox1;
                while (t < Files.Length)
                {
                    string FilenameScript = Files[t];
                    // Dateiname ohne Endung übernehmen
                    string BE_Typ = "";
                    // Strips folder and extension; an empty folder leaves the list empty.
                    BE_Typ = Path.GetFileNameWithoutExtension(FilenameScript);
                    withBlock.Items.Add(BE_Typ);
                    // Math.Round(t + 1.0) simply advances t by one.
                    t = (int)Math.Round(t + 1.0);
                }
            }
        }

        // Form-Schliessen 
        private void SCRIPT_FRM_LOAD_FormClosing(object sender, FormClosingEventArgs e)
        {
            GlobalFile.SaveFormState(this, "");
        }

        // Form laden
        private void frm_Script_LOAD_Load(object sender, EventArgs e)
        {
            // Alle Bezeichner übersetzen
            Text = GlobalFile.Language.GetString(Text);
            foreach (Control ctrl in this.Controls)
            {
                {
                    var withBlock = ctrl;
                    // Only the form, its direct controls and their direct children are translated;
                    // controls nested deeper keep their designer text.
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

        // Form laden durch Doppelklick
        private void ListBox1_DoubleClick(object sender, EventArgs e)
        {
            // A double-click with nothing selected does nothing and keeps the dialog open.
            if (ListBox1.SelectedItem is not null)
            {
                FileName = ListBox1.SelectedItem.ToString();
                this.DialogResult = System.Windows.Forms.DialogResult.OK;
                this.Close();
            }
        }

        private void ListBox1_KeyPress(object sender, KeyPressEventArgs e)
        {
            // Enter confirms without reading the selection; FileName holds whatever
            // SelectedIndexChanged last stored, or "" if nothing was ever selected.
            if (e.KeyChar == '\r')
            {
                this.DialogResult = System.Windows.Forms.DialogResult.OK;
                this.Close();
            }
        }

        private void ListBox1_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Keeps FileName in step with the highlighted item so that Enter and Button1 can
            // return it.
            if (ListBox1.SelectedItem is not null)
            {
                FileName = ListBox1.SelectedItem.ToString();
            }
        }

        private void Button1_Click(object sender, EventArgs e)
        {
            // Works like Enter: it closes with OK and the current FileName, which may be "".
            this.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.Close();
        }

        private void Button2_Click(object sender, EventArgs e)
        {
            // Cancel leaves FileName at the last selection, so callers must check DialogResult
            // before using it.
            this.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.Close();
        }
    }
}
