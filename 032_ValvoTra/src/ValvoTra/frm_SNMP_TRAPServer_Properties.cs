using System;
using System.Windows.Forms;

namespace ValvoTra
{
	/// <summary>
	/// Whitelist -> SNMP-Trap-Server, Eigenschaften: der UDP-Port, auf dem die Laufzeit Traps empfängt.
	/// Er steht in den Bytes 635/636 der Projektdatei, die er mit dem letzten Eintrag von Rezept5 teilt
	/// (LoadProject der Laufzeit: SNMPTrap_Server_Port = Rezept5(15)).
	/// </summary>
	public partial class frm_SNMP_TRAPServer_Properties : Form
	{
		internal NumericUpDown nudPort = new NumericUpDown { Dock = DockStyle.Top, Minimum = 0, Maximum = 32767 };

		public frm_SNMP_TRAPServer_Properties()
		{
			Text = GlobalFile.Language.GetString("*Project_Properties_SNMP_TRAP_SERVER");
			FormBorderStyle = FormBorderStyle.FixedDialog;
			StartPosition = FormStartPosition.CenterParent;
			Size = new System.Drawing.Size(320, 110);
			nudPort.Value = Math.Max((short)0, GlobalFile.glbProject.Rezept5[15]);
			DialogAufbau.OkAbbrechen(this, nudPort);
			FormClosing += (s, e) =>
			{
				if (DialogResult != DialogResult.OK) return;
				GlobalFile.glbProject.Rezept5[15] = (short)nudPort.Value;
				GlobalFile.SetChangeFlag(true);
			};
		}
	}
}
