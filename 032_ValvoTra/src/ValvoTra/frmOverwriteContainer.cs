using System;
using System.Windows.Forms;

namespace ValvoTra
{
	/// <summary>
	/// Einen Container gibt es im Ziel schon: überschreiben (Yes), nicht übernehmen (No), unter
	/// neuer Nummer übernehmen (Retry) oder den vorhandenen behalten (Ignore).
	/// </summary>
	public partial class frmOverwriteContainer : Form
	{
		public frmOverwriteContainer(string meldung, string titel)
		{
			FlowLayoutPanel unten = DialogAufbau.Unten(this);
			Text = titel;
			Size = new System.Drawing.Size(520, 160);
			Controls.Add(new Label { Dock = DockStyle.Fill, Padding = new Padding(10), Text = meldung });
			DialogAufbau.Knopf(this, unten, GlobalFile.Language.GetString("*Keep"), DialogResult.Ignore);
			DialogAufbau.Knopf(this, unten, GlobalFile.Language.GetString("*NewNumber"), DialogResult.Retry);
			DialogAufbau.Knopf(this, unten, GlobalFile.Language.GetString("*No"), DialogResult.No);
			AcceptButton = DialogAufbau.Knopf(this, unten, GlobalFile.Language.GetString("*Yes"), DialogResult.Yes);
		}
	}
}
