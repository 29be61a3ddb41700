using System;
using System.Windows.Forms;

namespace ValvoTra
{
	/// <summary>
	/// Fragt, ob etwas überschrieben (gelöscht) wird: Ja (Yes), Ja für alle (Ignore), Nein (No),
	/// Nein für alle (Abort).
	/// </summary>
	public partial class frmOverwriteDialog : Form
	{
		public Button btnYes;
		public Button btnYesAll;
		public Button btnNo;
		public Button btnNoAll;

		public frmOverwriteDialog(string titel, string meldung)
		{
			FlowLayoutPanel unten = DialogAufbau.Unten(this);
			Text = titel;
			Size = new System.Drawing.Size(480, 170);
			Controls.Add(new Label { Dock = DockStyle.Fill, Padding = new Padding(10), Text = meldung });
			btnNoAll = DialogAufbau.Knopf(this, unten, GlobalFile.Language.GetString("*NoAll"), DialogResult.Abort);
			btnNo = DialogAufbau.Knopf(this, unten, GlobalFile.Language.GetString("*No"), DialogResult.No);
			btnYesAll = DialogAufbau.Knopf(this, unten, GlobalFile.Language.GetString("*YesAll"), DialogResult.Ignore);
			btnYes = DialogAufbau.Knopf(this, unten, GlobalFile.Language.GetString("*Yes"), DialogResult.Yes);
		}
	}
}
