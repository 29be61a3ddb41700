using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace ValvoTra
{
	// Vorschau einer Bilddatei (z. B. der erzeugten Bildnavigation).
	public partial class frmPicturePreview : Form
	{
		private static frmPicturePreview m_Instanz;
		private readonly PictureBox pic = new PictureBox { Dock = DockStyle.Fill, SizeMode = PictureBoxSizeMode.Zoom };
		private string m_Filename;

		public frmPicturePreview()
		{
			Size = new Size(800, 600);
			StartPosition = FormStartPosition.CenterScreen;
			Controls.Add(pic);
		}

		public static frmPicturePreview getInstance()
		{
			if (m_Instanz == null || m_Instanz.IsDisposed)
				m_Instanz = new frmPicturePreview();
			return m_Instanz;
		}

		// Das Bild wird aus einer Kopie gelesen, damit die Datei danach gelöscht werden kann.
		public string Filename
		{
			get { return m_Filename; }
			set
			{
				m_Filename = value;
				Text = Path.GetFileName(value);
				if (File.Exists(value))
					using (MemoryStream ms = new MemoryStream(File.ReadAllBytes(value)))
						pic.Image = Image.FromStream(ms);
			}
		}
	}
}
