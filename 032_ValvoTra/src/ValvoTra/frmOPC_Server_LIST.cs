using System;
using System.Windows.Forms;

namespace ValvoTra
{
	/// <summary>
	/// Wahl des OPC-Servers (ProgID). Auf diesem Rechner ist kein OPC-Server registriert, die ProgID
	/// wird eingegeben.
	/// </summary>
	public partial class frmOPC_Server_LIST : Form
	{
		private readonly TextBox txtServer = new TextBox { Dock = DockStyle.Top };

		public frmOPC_Server_LIST()
		{
			Text = "OPC Server";
			FormBorderStyle = FormBorderStyle.FixedDialog;
			StartPosition = FormStartPosition.CenterParent;
			Size = new System.Drawing.Size(360, 110);
			Button ok = new Button { Text = GlobalFile.Language.GetString("*OK"), DialogResult = DialogResult.OK };
			Button abbrechen = new Button { Text = GlobalFile.Language.GetString("*Cancel"), DialogResult = DialogResult.Cancel };
			FlowLayoutPanel unten = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 34, FlowDirection = FlowDirection.RightToLeft };
			unten.Controls.Add(abbrechen);
			unten.Controls.Add(ok);
			Controls.Add(txtServer);
			Controls.Add(unten);
			AcceptButton = ok;
			CancelButton = abbrechen;
		}

		public string OPCServerName
		{
			get { return txtServer.Text.Trim(); }
		}
	}
}
