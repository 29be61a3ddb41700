using System;
using System.IO;
using System.Windows.Forms;

namespace ValvoTra
{
	/// <summary>
	/// Fragt, ob Änderungen gespeichert werden (Ja, Nein, Abbrechen). Modus 0: das Projekt im
	/// Ordner pfad, 1: die Skriptdatei pfad, 2: die Projekteinstellungen.
	/// </summary>
	public partial class frmSaveDialog : Form
	{
		public frmSaveDialog(string pfad, int modus)
		{
			FlowLayoutPanel unten = DialogAufbau.Unten(this);
			Text = GlobalFile.Language.GetString("*Speichern");
			Size = new System.Drawing.Size(420, 150);
			string name = modus == 1 ? Path.GetFileName(pfad) : GlobalFile.glbProject.Projectname;
			Controls.Add(new Label { Dock = DockStyle.Fill, Padding = new Padding(10), Text = GlobalFile.Language.GetString("*SaveChanges") + Environment.NewLine + name });
			DialogAufbau.Knopf(this, unten, GlobalFile.Language.GetString("*Cancel"), DialogResult.Cancel).Name = "btnCancel";
			DialogAufbau.Knopf(this, unten, GlobalFile.Language.GetString("*No"), DialogResult.No).Name = "btnNo";
			Button ja = DialogAufbau.Knopf(this, unten, GlobalFile.Language.GetString("*Yes"), DialogResult.Yes);
			ja.Name = "btnYes";
			AcceptButton = ja;
		}
	}
}
