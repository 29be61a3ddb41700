/*
 * On load, translates the dialog title and controls, then fills the message label from three
 * language strings separated by blank lines.
 */
using System;
using System.Text;
using System.Windows.Forms;

namespace ValvoTra
{
	public partial class frmWhiteListCheck : Form
	{
		private void frmWhiteListCheck_Load(object sender, EventArgs e)
		{
			Text = GlobalFile.Language.GetString(Text);
			GlobalFile.SetLanguageInForm(this);
			Label1.Text = GlobalFile.Language.GetString("*WhiteListNewGenerated1") + "\r\n\r\n" + GlobalFile.Language.GetString("*WhiteListNewGenerated2") + "\r\n\r\n" + GlobalFile.Language.GetString("*WhiteListNewGenerated3");
		}
	}
}
