/*
 * Shows a small fixed dialog, centred on its parent, with one masked text box handed to
 * DialogAufbau.OkAbbrechen; Passwort reads or presets that box's text.
 */
using System;
using System.Windows.Forms;

namespace ValvoTra
{
	// Eingabe eines Kanal-Passworts (verdeckt).
	public partial class frmPasswortEingabe : Form
	{
		private readonly TextBox txtPasswort = new TextBox { UseSystemPasswordChar = true, Dock = DockStyle.Top };

		public frmPasswortEingabe()
		{
			Text = GlobalFile.Language.GetString("*Passwort");
			FormBorderStyle = FormBorderStyle.FixedDialog;
			StartPosition = FormStartPosition.CenterParent;
			Size = new System.Drawing.Size(300, 110);
			DialogAufbau.OkAbbrechen(this, txtPasswort);
		}

		public string Passwort
		{
			get { return txtPasswort.Text; }
			// Setting this before the dialog is shown pre-fills the box, still masked.
			set { txtPasswort.Text = value; }
		}
	}
}
