/*
 * Downloads a project from a device over FTP into a local folder. On load, the control texts are
 * translated and the server, port and user boxes are filled from line lists stored in the project
 * folder. The refresh button lists the .prj files below the root that Wurzel builds. The get
 * button first downloads the chosen .prj file, then recursively the folder of the same name. Every
 * FTP call goes through Anfrage, which reads the current box contents each time, so edits take
 * effect on the next click. Progress and error messages go to the output list.
 */
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace ValvoTra
{
	/// <summary>
	/// Projekt -> Vom Gerät holen: listet die Projekte im Ordner calrozo des Geräts (FTP, wie "An Gerät senden" sie
	/// ablegt: Name.prj und der Ordner Name) und lädt das gewählte mit seinen Unterordnern in einen Zielordner.
	/// Gerät, Port und Benutzer kommen aus den Listen des Projekts (FTPServerList, FTPPortList, FTPUserList).
	/// </summary>
	public partial class frmGetFromDevice : Form
	{
		private ComboBox cmbFTP_Server, cmbFTP_Port, cmbFTP_User;
		private TextBox txtFTP_Password, txtFolder;
		private ListBox lstProjects;
		private Button btnRefreshList, btnFolder, btnGet, btnClose;
		private ListBox lstOutput;

		public frmGetFromDevice()
		{
			GroupBox grpDevice = new GroupBox { Text = "*frmGetFromDevice_grpDevice", Location = new Point(8, 8), Size = new Size(496, 104) };
			cmbFTP_Server = new ComboBox { Location = new Point(110, 20), Size = new Size(150, 22) };
			cmbFTP_Port = new ComboBox { Location = new Point(336, 20), Size = new Size(150, 22) };
			cmbFTP_User = new ComboBox { Location = new Point(110, 48), Size = new Size(150, 22) };
			txtFTP_Password = new TextBox { Location = new Point(336, 48), Size = new Size(150, 22), UseSystemPasswordChar = true };
			btnRefreshList = new Button { Text = "*frmGetFromDevice_btnRefreshList", Location = new Point(110, 74), Size = new Size(150, 24) };
			grpDevice.Controls.AddRange(new Control[] {
				new Label { Text = "*frmSendToDevice_FTPServer", Location = new Point(8, 23), Size = new Size(100, 18) }, cmbFTP_Server,
				new Label { Text = "Port", Location = new Point(270, 23), Size = new Size(64, 18) }, cmbFTP_Port,
				new Label { Text = "*frmSendToDevice_FTPUser", Location = new Point(8, 51), Size = new Size(100, 18) }, cmbFTP_User,
				new Label { Text = "*frmSendToDevice_FTPPass", Location = new Point(270, 51), Size = new Size(64, 18) }, txtFTP_Password,
				btnRefreshList });
			lstProjects = new ListBox { Location = new Point(8, 118), Size = new Size(496, 96) };
			txtFolder = new TextBox { Location = new Point(8, 222), Size = new Size(460, 22) };
			btnFolder = new Button { Text = "...", Location = new Point(474, 221), Size = new Size(30, 24) };
			btnGet = new Button { Text = "*frmGetFromDevice_btnGet", Location = new Point(8, 250), Size = new Size(150, 28) };
			lstOutput = new ListBox { Location = new Point(8, 284), Size = new Size(496, 96) };
			btnClose = new Button { Text = "*frmSendToDevice_btnClose", Location = new Point(404, 386), Size = new Size(100, 28), DialogResult = DialogResult.Cancel };
			Controls.AddRange(new Control[] { grpDevice, lstProjects, txtFolder, btnFolder, btnGet, lstOutput, btnClose });
			ClientSize = new Size(512, 420);
			FormBorderStyle = FormBorderStyle.FixedDialog;
			StartPosition = FormStartPosition.CenterParent;
			CancelButton = btnClose;
			Text = "*frmGetFromDevice";
			Load += frmGetFromDevice_Load;
			btnRefreshList.Click += btnRefreshList_Click;
			btnFolder.Click += btnFolder_Click;
			btnGet.Click += btnGet_Click;
		}

		private void frmGetFromDevice_Load(object sender, EventArgs e)
		{
			// Top-level controls and their direct children carry language keys as Text, and these
			// are replaced here by the translations. Controls nested deeper are not translated.
			Text = GlobalFile.Language.GetString(Text);
			foreach (Control c in Controls)
			{
				c.Text = GlobalFile.Language.GetString(c.Text);
				foreach (Control c2 in c.Controls)
					c2.Text = GlobalFile.Language.GetString(c2.Text);
			}
			Liste(cmbFTP_Server, "FTPServerList");
			Liste(cmbFTP_Port, "FTPPortList");
			Liste(cmbFTP_User, "FTPUserList");
			// Port 21 is filled in only when the port list is missing or empty.
			if (cmbFTP_Port.Text.Length == 0) cmbFTP_Port.Text = "21";
		}

		// Die Listen von "An Gerät senden" (UTF-16, eine Zeile je Eintrag); der letzte ist der zuletzt benutzte.
		private void Liste(ComboBox cmb, string datei)
		{
			string pfad = Path.Combine(GlobalFile.glbProject.Path, datei);
			if (!File.Exists(pfad)) return;
			// Lines are trimmed, blank lines are dropped, and duplicates are reduced to their
			// first occurrence. The last remaining entry is preselected.
			cmb.Items.AddRange(File.ReadAllLines(pfad, Encoding.Unicode).Select(z => z.Trim()).Where(z => z.Length > 0).Distinct().ToArray());
			if (cmb.Items.Count > 0) cmb.SelectedIndex = cmb.Items.Count - 1;
		}

		// ftp://Gerät:Port/calrozo/ (der Eintrag der Geräteliste kann "Adresse - Beschreibung" sein)
		private string Wurzel()
		{
			return "ftp://" + cmbFTP_Server.Text.Split(new[] { '-' }, 2)[0].Trim() + ":" + cmbFTP_Port.Text.Trim() + "/calrozo/";
		}

		private FtpWebResponse Anfrage(string url, string methode)
		{
			FtpWebRequest req = (FtpWebRequest)WebRequest.Create(url);
			req.Proxy = null;
			req.Credentials = new NetworkCredential(cmbFTP_User.Text, txtFTP_Password.Text);
			// Each request opens its own connection: no keep-alive, passive mode, binary transfer,
			// no proxy. The caller must dispose the response.
			req.KeepAlive = false;
			req.UseBinary = true;
			req.UsePassive = true;
			req.Method = methode;
			return (FtpWebResponse)req.GetResponse();
		}

		private FTPDirectoryListItem[] Ordnerliste(string url)
		{
			using (FtpWebResponse r = Anfrage(url, WebRequestMethods.Ftp.ListDirectoryDetails))
			using (StreamReader sr = new StreamReader(r.GetResponseStream(), Encoding.UTF8))
				return sr.ReadToEnd().Split('\r', '\n').Where(z => z.Trim().Length > 0).Select(z => FTPDirectoryListItem.Parse(z.Trim())).Where(i => i.Name != "." && i.Name != "..").ToArray();
		}

		private void btnRefreshList_Click(object sender, EventArgs e)
		{
			lstProjects.Items.Clear();
			try
			{
				foreach (FTPDirectoryListItem i in Ordnerliste(Wurzel()))
					if (!i.IsDirectory && string.Equals(Path.GetExtension(i.Name), ".prj", StringComparison.OrdinalIgnoreCase))
						lstProjects.Items.Add(Path.GetFileNameWithoutExtension(i.Name));
				if (lstProjects.Items.Count > 0) lstProjects.SelectedIndex = 0;
			}
			catch (Exception ex)
			{
				// A failed listing is logged in full, but only its message appears in the output
				// list; the project list stays empty.
				GlobalFile.WriteToErrorLog(ex.ToString());
				lstOutput.Items.Add(ex.Message);
			}
		}

		private void btnFolder_Click(object sender, EventArgs e)
		{
			using (FolderBrowserDialog dlg = new FolderBrowserDialog { SelectedPath = txtFolder.Text, ShowNewFolderButton = true })
				if (dlg.ShowDialog() == DialogResult.OK) txtFolder.Text = dlg.SelectedPath;
		}

		// Holt Name.prj (die Endung, wie das Gerät sie schreibt) und den Ordner Name des Geräts in den Zielordner.
		private void btnGet_Click(object sender, EventArgs e)
		{
			// Nothing happens unless a project is selected and the target folder is not blank.
			if (lstProjects.SelectedItem == null || txtFolder.Text.Trim().Length == 0) return;
			string name = lstProjects.SelectedItem.ToString();
			Cursor = Cursors.WaitCursor;
			try
			{
				Directory.CreateDirectory(txtFolder.Text);
				// The root is listed again to get the file name exactly as the device spells it.
				// First throws if the file is gone, and the catch below handles that.
				string prj = Ordnerliste(Wurzel()).Select(i => i.Name).First(n => string.Equals(n, name + ".prj", StringComparison.OrdinalIgnoreCase));
				Holen(Wurzel() + prj, Path.Combine(txtFolder.Text, prj));
				// The .prj file is fetched before the folder. An error in any single download
				// stops all the remaining ones.
				OrdnerHolen(Wurzel() + name, Path.Combine(txtFolder.Text, name));
				lstOutput.Items.Add(GlobalFile.Language.GetString("*sendToDevice_finished"));
			}
			catch (Exception ex)
			{
				GlobalFile.WriteToErrorLog(ex.ToString());
				lstOutput.Items.Add(ex.Message);
				Interaction.MsgBox(ex.Message, MsgBoxStyle.Exclamation);
			}
			// Reached both after success and after a caught error.
			Cursor = Cursors.Default;
		}

		private void OrdnerHolen(string url, string ordner)
		{
			Directory.CreateDirectory(ordner);
			// The local folder is created before its listing is read. Subdirectories recurse;
			// every other entry is downloaded into that folder.
			foreach (FTPDirectoryListItem i in Ordnerliste(url + "/"))
				if (i.IsDirectory)
					OrdnerHolen(url + "/" + i.Name, Path.Combine(ordner, i.Name));
				else
					Holen(url + "/" + i.Name, Path.Combine(ordner, i.Name));
		}

		private void Holen(string url, string datei)
		{
			// Shows only the path below /calrozo/; the nine characters of that marker are skipped.
			lstOutput.Items.Add(url.Substring(url.IndexOf("/calrozo/") + 9));
			lstOutput.TopIndex = lstOutput.Items.Count - 1;
			using (FtpWebResponse r = Anfrage(url, WebRequestMethods.Ftp.DownloadFile))
			using (Stream s = r.GetResponseStream())
			using (FileStream f = File.Create(datei))
				s.CopyTo(f);
			// Lets the output list repaint between files, because the whole download runs on the
			// UI thread.
			Application.DoEvents();
		}
	}
}
