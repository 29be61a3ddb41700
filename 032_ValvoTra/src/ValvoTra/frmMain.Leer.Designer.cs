namespace ValvoTra
{
	public partial class frmMain : global::System.Windows.Forms.Form
	{
	}
}
