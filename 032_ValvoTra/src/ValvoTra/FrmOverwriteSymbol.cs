using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace ValvoTra
{
	/// <summary>
	/// Ein Symbol gibt es im Ziel schon: beide Bilder nebeneinander; Überschreiben (Yes), alle
	/// überschreiben (Ignore) oder unter einer freien Nummer ablegen (No).
	/// </summary>
	public partial class FrmOverwriteSymbol : Form
	{
		public FrmOverwriteSymbol(string titel, string meldung, string quelle, string ziel)
		{
			FlowLayoutPanel unten = DialogAufbau.Unten(this);
			Text = titel;
			Size = new Size(420, 260);
			FlowLayoutPanel bilder = new FlowLayoutPanel { Dock = DockStyle.Fill };
			foreach (string datei in new[] { quelle, ziel })
				if (File.Exists(datei))
					using (MemoryStream ms = new MemoryStream(File.ReadAllBytes(datei)))
						bilder.Controls.Add(new PictureBox { Image = new Bitmap(Image.FromStream(ms)), SizeMode = PictureBoxSizeMode.Zoom, Size = new Size(96, 96) });
			Controls.Add(bilder);
			Controls.Add(new Label { Dock = DockStyle.Top, Height = 40, Text = meldung });
			DialogAufbau.Knopf(this, unten, GlobalFile.Language.GetString("*No"), DialogResult.No);
			DialogAufbau.Knopf(this, unten, GlobalFile.Language.GetString("*YesAll"), DialogResult.Ignore);
			AcceptButton = DialogAufbau.Knopf(this, unten, GlobalFile.Language.GetString("*Yes"), DialogResult.Yes);
		}
	}
}
