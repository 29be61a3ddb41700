/*
 * Lets the user pick a font and how to apply it. Load restores the saved window state, translates
 * the form's texts, sets the language selector's range, and shows the current font on the large
 * button. Clicking that button opens a font dialog. The public fields Zeichensatz and Allesprachen
 * hold the chosen values.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Drawing;
using System.Windows.Forms;
namespace ValvoTra
{
	[DesignerGenerated()]
	public partial class frm_FontChange
	{


		private void frm_FontChange_FormClosing(object sender, FormClosingEventArgs e)
		{
			GlobalFile.SaveFormState(this, "");
		}

		private void frm_FontChange_Load(object sender, EventArgs e)
		{
			GlobalFile.LoadFormState(this, "");
			Text = GlobalFile.Language.GetString(Text);
			// Translation reaches controls only four levels deep; deeper controls keep their text.
			foreach (Control cControl in Controls)
			{
				cControl.Text = GlobalFile.Language.GetString(cControl.Text);
				foreach (Control cControl2 in cControl.Controls)
				{
					cControl2.Text = GlobalFile.Language.GetString(cControl2.Text);
					foreach (Control cControl3 in cControl2.Controls)
					{
						cControl3.Text = GlobalFile.Language.GetString(cControl3.Text);
						foreach (Control cControl4 in cControl3.Controls)
							cControl4.Text = GlobalFile.Language.GetString(cControl4.Text);
					}
				}
			}
			// The maximum comes from GlobalFile.MaxSprache, and the value is reset to 1 on every
			// load.
			NudSprachen.Minimum = decimal.One;
			NudSprachen.Maximum = new decimal(GlobalFile.MaxSprache);
			NudSprachen.Value = decimal.One;
			// A font the caller sets before Load is kept; otherwise a 12-point regular default is
			// used.
			if (Zeichensatz == null)
			{
				Zeichensatz = new System.Drawing.Font("Microsoft Sans Serif", 12F, FontStyle.Regular);
			}
			FontDarstellen();
		}

		public void FontDarstellen()
		{
			// For example, the default font gives "Microsoft Sans Serif , 12 , Regular", drawn in
			// that font.
			Button1.Text = Zeichensatz.Name + " , " + (float)Zeichensatz.Size + " , " + Zeichensatz.Style;
			Button1.Font = Zeichensatz;
		}

		private void Button1_Click(object sender, EventArgs e)
		{
			FontDialog fontDialog;
			fontDialog = new System.Windows.Forms.FontDialog();
			// The dialog opens on the current font; Zeichensatz changes only on OK.
			fontDialog.Font = Zeichensatz;
			if (fontDialog.ShowDialog() == DialogResult.OK)
			{
				Zeichensatz = fontDialog.Font;
				FontDarstellen();
			}
		}

		private void Button2_Click(object sender, EventArgs e)
		{
			FontDialog fontDialog;
			fontDialog = new System.Windows.Forms.FontDialog();
			if (fontDialog.ShowDialog() == DialogResult.OK)
			{
				Zeichensatz = fontDialog.Font;
				FontDarstellen();
			}
		}

		private void Button3_Click(object sender, EventArgs e)
		{
			FontDialog fontDialog;
			fontDialog = new System.Windows.Forms.FontDialog();
			if (fontDialog.ShowDialog() == DialogResult.OK)
			{
				Zeichensatz = fontDialog.Font;
				FontDarstellen();
			}
		}

		private void CheckBox1_CheckedChanged(object sender, EventArgs e)
		{
			if (CheckBox1.Checked == true)
			{
				NudSprachen.Enabled = false;
			}
			else
			{
				NudSprachen.Enabled = true;
			}
			// When the box is ticked, the language number is locked.
			Allesprachen = CheckBox1.Checked;
		}
	}
}
