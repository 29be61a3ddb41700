using System;
using System.Windows.Forms;

namespace ValvoTra
{
	public partial class frmCheckProject : Form
	{
	}
}
