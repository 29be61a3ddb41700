using System;
using System.Windows.Forms;

namespace ValvoTra
{
	public partial class frm_SNMP_TRAPServer_Properties : Form
	{
	}
}
