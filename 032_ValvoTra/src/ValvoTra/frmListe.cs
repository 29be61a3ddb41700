using System;
using System.Windows.Forms;

namespace ValvoTra
{
	/// <summary>
	/// Auswahl eines Eintrags aus einer Liste (z. B. eines Feldnamens einer Datenquelle). Eintrag
	/// ist der gewählte Text, wenn der Dialog mit OK endet.
	/// </summary>
	public partial class frmListe : Form
	{
		public Label Label1 = new Label();
		public ListBox ListBox1 = new ListBox();

		public string Eintrag = string.Empty;

		public frmListe()
		{
			Size = new System.Drawing.Size(320, 360);
			StartPosition = FormStartPosition.Manual;
			FormBorderStyle = FormBorderStyle.SizableToolWindow;
			Label1.Dock = DockStyle.Top;
			Label1.Height = 36;
			ListBox1.Dock = DockStyle.Fill;
			DialogAufbau.OkAbbrechen(this, ListBox1, Label1);
			ListBox1.DoubleClick += (s, e) => { if (ListBox1.SelectedItem != null) { DialogResult = DialogResult.OK; } };
			FormClosing += (s, e) => { if (DialogResult == DialogResult.OK && ListBox1.SelectedItem != null) Eintrag = ListBox1.SelectedItem.ToString(); };
		}
	}
}
