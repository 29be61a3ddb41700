using System;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;

namespace ValvoTra
{
	// Hilfe -> Über ...: Name, Version und Copyright des Editors aus seiner Assembly.
	public partial class frmAbout : Form
	{
		internal Label lblInfo;

		public frmAbout()
		{
			Assembly a = Assembly.GetExecutingAssembly();
			AssemblyCopyrightAttribute copyright = (AssemblyCopyrightAttribute)Attribute.GetCustomAttribute(a, typeof(AssemblyCopyrightAttribute));
			Text = GlobalFile.Language.GetString("*Help_About");
			FormBorderStyle = FormBorderStyle.FixedDialog;
			MaximizeBox = false;
			MinimizeBox = false;
			StartPosition = FormStartPosition.CenterParent;
			ClientSize = new Size(360, 140);
			lblInfo = new Label { Dock = DockStyle.Fill, TextAlign = ContentAlignment.MiddleCenter };
			lblInfo.Text = a.GetName().Name + "\r\n" + "Version " + a.GetName().Version + "\r\n" + (copyright != null ? copyright.Copyright : string.Empty);
			Button btnOK = new Button { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
			Controls.Add(lblInfo);
			Controls.Add(btnOK);
			AcceptButton = btnOK;
			// The same button is also the accept button, so both Enter and Esc close the dialog
			// with DialogResult.OK.
			CancelButton = btnOK;
		}
	}
}
