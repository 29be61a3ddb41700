using System;
using System.Windows.Forms;

namespace ValvoTra
{
	public partial class frmBACnet_ITEM_LIST : Form
	{
	}
}
