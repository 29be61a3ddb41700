using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace ValvoTra
{
	public partial class frmProjectWizard
	{
		/// <summary>
		/// Legt das Projekt aus den Angaben des Assistenten an: Projektordner mit ProjektInfo.xml und
		/// einem leeren Startbild in der gewählten Auflösung, die .Prj-Datei daneben, der gewählte
		/// Kanal als Kanal 1. Gespeichert wird es vom Hauptfenster nach dem Schließen.
		/// </summary>
		private void createProject()
		{
			string ordner = txtProjectDirectory.Text.TrimEnd('\\', '/');
			if (ProjectAlreadyExists())
			{
				Interaction.MsgBox(GlobalFile.Language.GetString("*ProjectAlreadyExists"), MsgBoxStyle.Exclamation);
				return;
			}
			Directory.CreateDirectory(ordner);
			Projekt_Type p = new Projekt_Type();
			p.Projectname = Path.GetFileName(ordner);
			p.Path = ordner;
			p.Filename = ordner + ".Prj";
			GlobalFile.glbProject = p;
			saveProjectInfo(ordner);
			// die Einstellungen der Laufzeit aus der Vorlage im Systemordner
			if (File.Exists(Path.Combine(GlobalFile.SysPath, "VisAMVOK.ini")))
				File.Copy(Path.Combine(GlobalFile.SysPath, "VisAMVOK.ini"), Path.Combine(ordner, "VisAMVOK.ini"));
			VTP info = GlobalFile.GetVTPInfo();
			p.CALROZOVersion = info.CALROZO;
			p.defaultPictureSize = info.Auflösung;
			p.fieldStyle = cmbStyle.SelectedItem != null ? cmbStyle.SelectedItem.ToString() : string.Empty;
			if (kanal != null)
				p.Kanal[0, 0] = (short)kanal.dranetraNr;
			string[] wh = (info.Auflösung ?? string.Empty).ToLower().Split('x');
			int w, h;
			if (wh.Length != 2 || !int.TryParse(wh[0], out w) || !int.TryParse(wh[1], out h)) { w = 800; h = 600; }
			using (Bitmap b = new Bitmap(w, h))
			{
				using (Graphics g = Graphics.FromImage(b)) g.Clear(Color.White);
				b.Save(Path.Combine(ordner, "BILD_001.png"), ImageFormat.Png);
			}
			p.BildNamen[0] = GlobalFile.Language.GetString("*Picture") + " 1";
			p.BildBackgroundPicture[0] = Path.Combine(ordner, "BILD_001.png");
			p.Startbild = 1;
			GlobalFile.SaveProjectDotNet(p, true);
			DialogResult = DialogResult.OK;
			Close();
		}
	}
}
