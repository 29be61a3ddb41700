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
			DialogAufbau.OkAbbrechen(this, txtServer);
		}

		public string OPCServerName
		{
			get { return txtServer.Text.Trim(); }
		}
	}
}
