// Stand-in for explorer.exe, the Windows file manager that the editor starts to show the project
// folder (032 Projekt -> Projektordner öffnen: explorer.exe "<folder>"): a window that lists the
// folder's subfolders and files; a double click on a subfolder shows that one. A file (032 Bild ->
// Navigation: explorer.exe "<graph>.pdf") is opened with the system's program for it (xdg-open).
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Windows.Forms;

static class Explorer
{
	[STAThread]
	static void Main(string[] args)
	{
		if (args.Length > 0 && File.Exists(args[0]))
		{
			Process.Start("xdg-open", "\"" + args[0] + "\"").WaitForExit();
			return;
		}
		ListView liste = new ListView { Dock = DockStyle.Fill, View = View.Details };
		liste.Columns.Add("Name", 300);
		liste.Columns.Add("Größe", 100, HorizontalAlignment.Right);
		Form f = new Form { Width = 520, Height = 420 };
		f.Controls.Add(liste);
		Action<string> zeigen = null;
		zeigen = ordner =>
		{
			f.Text = ordner;
			liste.Items.Clear();
			foreach (string d in Directory.GetDirectories(ordner).OrderBy(d => d))
				liste.Items.Add(new ListViewItem(new[] { Path.GetFileName(d), "" }) { Tag = d });
			foreach (string d in Directory.GetFiles(ordner).OrderBy(d => d))
				liste.Items.Add(new ListViewItem(new[] { Path.GetFileName(d), new FileInfo(d).Length.ToString() }));
		};
		liste.DoubleClick += (s, e) =>
		{
			if (liste.SelectedItems.Count > 0 && liste.SelectedItems[0].Tag is string d) zeigen(d);
		};
		zeigen(Path.GetFullPath(args.Length > 0 ? args[0] : "."));
		Application.Run(f);
	}
}
