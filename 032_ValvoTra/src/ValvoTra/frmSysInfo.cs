/*
 * Builds a system information dialog entirely in code: a two-column details list of machine, user,
 * OS, runtime, screen and path values, plus one OK button that both Enter and Escape trigger.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace ValvoTra
{
	// Hilfe -> Systeminformation: Rechner, Betriebssystem, Laufzeit und Pfade des Editors.
	public partial class frmSysInfo : Form
	{
		internal ListView lvInfo;

		public frmSysInfo()
		{
			Text = GlobalFile.Language.GetString("*Help_SysInfo");
			StartPosition = FormStartPosition.CenterParent;
			ClientSize = new Size(520, 300);
			lvInfo = new ListView { Dock = DockStyle.Fill, View = View.Details, FullRowSelect = true };
			lvInfo.Columns.Add("", 160);
			lvInfo.Columns.Add("", 340);
			// Each value is turned into text with Convert.ToString, so sizes, versions and
			// booleans show in their default string form.
			Action<string, object> zeile = (name, wert) => lvInfo.Items.Add(new ListViewItem(new[] { name, Convert.ToString(wert) }));
			zeile("Rechner", Environment.MachineName);
			zeile("Benutzer", Environment.UserName);
			zeile("Betriebssystem", Environment.OSVersion);
			zeile("64 Bit", Environment.Is64BitOperatingSystem);
			zeile("Prozessoren", Environment.ProcessorCount);
			zeile("CLR", Environment.Version);
			zeile("Bildschirm", Screen.PrimaryScreen.Bounds.Size);
			zeile("Programmordner", GlobalFile.AppPath);
			zeile("Projekt", GlobalFile.glbProject.Filename);
			Button btnOK = new Button { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
			// The Fill list is added before the bottom-docked button, so the button takes its
			// strip first and the list fills only the remaining space.
			Controls.Add(lvInfo);
			Controls.Add(btnOK);
			AcceptButton = btnOK;
			CancelButton = btnOK;
		}
	}
}
