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
			Button ok = new Button { Text = GlobalFile.Language.GetString("*OK"), DialogResult = DialogResult.OK };
			Button abbrechen = new Button { Text = GlobalFile.Language.GetString("*Cancel"), DialogResult = DialogResult.Cancel };
			FlowLayoutPanel unten = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 34, FlowDirection = FlowDirection.RightToLeft };
			unten.Controls.Add(abbrechen);
			unten.Controls.Add(ok);
			Controls.Add(txtPasswort);
			Controls.Add(unten);
			AcceptButton = ok;
			CancelButton = abbrechen;
		}

		public string Passwort
		{
			get { return txtPasswort.Text; }
			set { txtPasswort.Text = value; }
		}
	}
}
