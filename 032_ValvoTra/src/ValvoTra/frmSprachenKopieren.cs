/*
 * Lets the user copy font settings between two languages of the current project. Load limits both
 * spinners to 1..LanguageCount, starts with the first and last language, translates the visible
 * texts and restores the saved window state. OK hands GlobalFile.CopyFieldFonts a source and a
 * target language index and three flags, one each for font name, size and style, then closes. Any
 * close saves the window state.
 */
using System;
using System.Data;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
namespace ValvoTra
{
    [DesignerGenerated()]
    public partial class frmSprachenKopieren : Form
    {
        public frmSprachenKopieren()
        {
            InitializeComponent();
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // Copying a language onto itself is refused with a beep, as is a request with no
            // checkbox ticked, and the dialog stays open.
            if (nudSprachen_von.Value != nudSprachen_nach.Value)
            {
                if (chkFontname.Checked || chkFontSize.Checked || chkFontStyle.Checked)
                {
                    bool blFontname = chkFontname.Checked;
                    bool blFontSize = chkFontSize.Checked;
                    bool blFontStyle = chkFontStyle.Checked;
                    // The spinners count languages from 1, and the call gets 0-based indices, so
                    // language 3 is passed as 2.
                    GlobalFile.CopyFieldFonts(Conversions.ToInteger(nudSprachen_von.Value - 1m), Conversions.ToInteger(nudSprachen_nach.Value - 1m), blFontname, blFontSize, blFontStyle);
                    this.Close();
                }
                else
                    Interaction.Beep();
            }
            else
                Interaction.Beep();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void frmSprachenKopieren_FormClosing(object sender, FormClosingEventArgs e)
        {
            // FormClosing fires for OK, Cancel and any other close, so the window state is saved
            // in every case.
            GlobalFile.SaveFormState(this, "");
        }

        private void frmSprachenKopieren_Load(object sender, EventArgs e)
        {
            try
            {
                // Minimum and Maximum are set before each Value, because a Value outside that
                // range throws.
                nudSprachen_von.Minimum = 1m;
                nudSprachen_von.Maximum = Conversions.ToDecimal(GlobalFile.glbProject.LanguageCount);
                nudSprachen_von.Value = 1m;
                nudSprachen_nach.Minimum = 1m;
                nudSprachen_nach.Maximum = Conversions.ToDecimal(GlobalFile.glbProject.LanguageCount);
                nudSprachen_nach.Value = GlobalFile.glbProject.LanguageCount;
                this.Text = GlobalFile.Language.GetString(this.Text);
                // Only controls nested up to four levels deep get translated texts. Deeper
                // controls keep their text.
                foreach (Control ctlAll0 in this.Controls)
                {
                    Control ctlAll = ctlAll0;
                    ctlAll.Text = GlobalFile.Language.GetString(ctlAll.Text);
                    foreach (Control ctlAll2 in ctlAll.Controls)
                    {
                        Control ctlAll22 = ctlAll2;
                        ctlAll22.Text = GlobalFile.Language.GetString(ctlAll22.Text);
                        foreach (Control ctlAll3 in ctlAll22.Controls)
                        {
                            Control ctlAll32 = ctlAll3;
                            ctlAll32.Text = GlobalFile.Language.GetString(ctlAll32.Text);
                            foreach (Control ctlAll4 in ctlAll32.Controls)
                            {
                                Control ctlAll42 = ctlAll4;
                                ctlAll42.Text = GlobalFile.Language.GetString(ctlAll42.Text);
                            }
                        }
                    }
                }

                GlobalFile.LoadFormState(this, "");
            }
            catch (Exception ex)
            {
                // Errors are swallowed, so the form still opens with whatever was set before the
                // failure.
                ProjectData.SetProjectError(ex);
                Exception localex = ex;
                ProjectData.ClearProjectError();
            }
        }
    }
}
