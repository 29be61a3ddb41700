/*
 * Scans hosts 1 to 255 of a subnet built from the first three octets the user types or picks from
 * this machine's addresses, then lists the responding devices in a tree. Go starts one Worker
 * thread per host and polls the shared IPRange array on the UI thread until every slot is Ready or
 * Stop sets Fertig. Each Worker pings its host, tries a TCP connection on port 21, and records
 * number and MAC address only when that connection succeeds. Clicking a tree node either stores
 * its address in PublicIP and enables OK, or resolves the host name and writes it into the node.
 */
using System;
using System.Data;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
	public partial class frmNetworkDeviceList : Form
	{
		[DllImport("wsock32.dll", SetLastError = true, CharSet = CharSet.Ansi, ExactSpelling = true)]
		private static extern uint inet_addr([MarshalAs(UnmanagedType.VBByRefStr)]ref string s);

		[DllImport("iphlpapi.dll", SetLastError = true, CharSet = CharSet.Ansi, ExactSpelling = true)]
		private static extern int SendARP(uint DestIP, int SrcIP, byte[] pMacAddr, ref int PhyAddrLen);

		/// <summary>
		/// Per-host scan result, written by one Worker thread and read by Go's polling loop.
		/// </summary>
		public struct IPType
		{
			/// <summary>
			/// Host number once the host has answered; 0 means not found, and Go resets it to 0
			/// before each scan.
			/// </summary>
			public int NR;
			/// <summary>
			/// Set by Worker when it finishes, whether or not the host answered, so Go can count
			/// completed hosts.
			/// </summary>
			public bool Ready;
			public string Name;
			public string MacID;
		}

		/// <summary>
		/// Indexed by the last octet; only slots 1 to 255 are used.
		/// </summary>
		private IPType[] IPRange = new IPType[256];
		/// <summary>
		/// Subnet prefix ending in a dot, for example "172.172.0." from the defaults, to which
		/// Worker appends its host number.
		/// </summary>
		private string Server;
		/// <summary>
		/// Shared stop flag: Stop sets it, and Go's wait loop ends when it is true.
		/// </summary>
		private bool Fertig = false;
		/// <summary>
		/// Address chosen in the tree, without its "IP=" tag prefix.
		/// </summary>
		public string PublicIP;

		public frmNetworkDeviceList()
		{
			FormClosing += frmNetworkDeviceList_FormClosing;
			Load += frmNetworkDeviceList_Load;
			// Both Load handlers run in subscription order, so saved form state and translation
			// come before the default octets are filled in.
			Load += frmMain_Load;
			InitializeComponent();
		}

		private void frmNetworkDeviceList_FormClosing(object sender, FormClosingEventArgs e)
		{
			GlobalFile.SaveFormState(this, "");
		}

		private void frmNetworkDeviceList_Load(object sender, EventArgs e)
		{
			GlobalFile.LoadFormState(this, "");
			this.Text = GlobalFile.Language.GetString(this.Text);
			foreach (Control c in this.Controls)
				c.Text = GlobalFile.Language.GetString(c.Text);
		}

		private void btnStart_Click(object sender, EventArgs e)
		{
			Scan();
		}

		private void Scan()
		{
			// Any empty octet box stops the scan with a message.
			if (Operators.CompareString(txtIP1.Text, "", false) == 0 | Operators.CompareString(txtIP2.Text, "", false) == 0 | Operators.CompareString(txtIP3.Text, "", false) == 0)
			{
				Interaction.MsgBox(GlobalFile.Language.GetString("*IPAddressNeeded"), MsgBoxStyle.Exclamation, null);
				return;
			}

			// Go blocks until the scan ends, so the buttons are swapped back only after it
			// returns.
			btnStart.Enabled = false;
			btnStop.Enabled = true;
			Go();
			btnStart.Enabled = true;
			btnStop.Enabled = false;
		}

		private void frmMain_Load(object sender, EventArgs e)
		{
			txtIP1.Text = "172";
			txtIP2.Text = "172";
			txtIP3.Text = "0";
			txtIP1.Select();
			btnStop.Enabled = false;
		}

		private void btnStop_Click(object sender, EventArgs e)
		{
			Fertig = true;
		}

		private void Go()
		{
			this.Server = txtIP1.Text + "." + txtIP2.Text + "." + txtIP3.Text + ".";
			int i = 1;
			do
			{
				IPRange[i].Ready = false;
				IPRange[i].NR = 0;
				// Each host gets its own thread, so all 255 pings run at once; i is boxed and
				// passed as the thread's argument.
				var Ping = new System.Threading.ParameterizedThreadStart(Worker);
				var ChkThread = new Thread(Ping);
				ChkThread.Start(i);
				i = checked(i + 1);
			}
			while (i <= 255);

			// Cleared only after all threads are started, so a Stop click made earlier has no
			// effect on this scan.
			Fertig = false;
			int Bereit, x, Zeile = 0;
			while (!Fertig)
			{
				Bereit = 0;
				x = 1;
				do
				{
					// Counts finished hosts; when all 255 slots are Ready the loop ends by itself.
					if (IPRange[x].Ready)
						Bereit = checked(Bereit + 1);
					x = checked(x + 1);
				}
				while (x <= 255);

				if (Bereit == 255)
				{
					Fertig = true;
				}
				else if (Bereit != Zeile)
				{
					Zeile = Bereit;
					pbPing.Value = Bereit;
					pbPing.Refresh();
					txtLog.Text = "";
					x = 1;
					do
					{
						if (IPRange[x].NR > 0)
							txtLog.Text += Conversions.ToString(IPRange[x].NR) + Constants.vbCrLf;
						x = checked(x + 1);
					}
					while (x <= 255);
				}

				// Lets the message loop run so a Stop click can set Fertig while this loop is
				// spinning.
				Application.DoEvents();
			}

			txtLog.Text = "";
			TreeView1.Nodes.Clear();
			i = 1;
			do
			{
				if (IPRange[i].NR > 0)
				{
					var nodIP = new TreeNode(Server + IPRange[i].NR.ToString());
					nodIP.Tag = "IP=" + Server + IPRange[i].NR.ToString();
					var nodSub = new TreeNode("MacID=" + IPRange[i].MacID);
					nodIP.Nodes.Add(nodSub);

					// Worker stores an empty Name, so these nodes get the "Name#" tag that makes a
					// click trigger a DNS lookup.
					if ((IPRange[i].Name ?? "").Trim().Length == 0)
					{
						nodSub = new TreeNode("Name =" + IPRange[i].Name);
						nodSub.Tag = "Name#" + Server + IPRange[i].NR.ToString();
					}
					else
					{
						nodSub = new TreeNode("Name =" + IPRange[i].Name);
						nodSub.Tag = "Name=" + Server + IPRange[i].NR.ToString();
					}

					nodIP.Nodes.Add(nodSub);
					TreeView1.Nodes.Add(nodIP);
				}

				i = checked(i + 1);
			}
			while (i <= 255);
			// Resets the bar, whose Maximum of 256 sits just above the 255 hosts counted.
			pbPing.Value = 0;
		}

		private void Worker(object IP)
		{
			string Adresse = Server + IP.ToString();
			bool erreichbar = false;
			try
			{
				// Ping with a 250 ms timeout; any exception counts as unreachable.
				erreichbar = My.MyProject.Computer.Network.Ping(Adresse, 250);
			}
			catch (Exception)
			{
			}

			if (erreichbar)
			{
				var tcpc = new System.Net.Sockets.TcpClient();
				try
				{
					// Only hosts that accept a TCP connection on port 21 are recorded; a refused
					// connection throws and is ignored.
					tcpc.Connect(System.Net.IPAddress.Parse(Adresse), 21);
					if (tcpc.Connected)
					{
						IPRange[Conversions.ToInteger(IP)].NR = Conversions.ToInteger(IP);
						IPRange[Conversions.ToInteger(IP)].MacID = GetMacID(Adresse);
						IPRange[Conversions.ToInteger(IP)].Name = "";
					}

					tcpc.Close();
				}
				catch (Exception ex)
				{
					ProjectData.SetProjectError(ex);
					Exception err = ex;
					ProjectData.ClearProjectError();
				}
			}

			// Set outside the try blocks so the slot counts as done even if the connection attempt
			// failed.
			IPRange[Conversions.ToInteger(IP)].Ready = true;
		}
		public static string GetMacID(string IPAddress)
		{
			// SendARP writes the hardware address into this buffer and its byte count back into
			// PhyAddrLen.
			byte[] PhyAddr = new byte[7];
			int PhyAddrLen = PhyAddr.Length;
			try
			{
				uint IpAddr = inet_addr(ref IPAddress);
				SendARP(IpAddr, 0, PhyAddr, ref PhyAddrLen);
			}
			catch (DllNotFoundException)
			{
				// wsock32/iphlpapi are Windows DLLs: without them the MAC ID stays empty.
				PhyAddrLen = 0;
			}

			// Formats the written bytes as hyphen-separated hex pairs, for example bytes 0x00 and
			// 0x1A give "00-1A".
			return BitConverter.ToString(PhyAddr, 0, PhyAddrLen);
		}

		private void TreeView1_AfterSelect(object sender, TreeViewEventArgs e)
		{
			// Only mouse selections react, so selection changes made by code do nothing here.
			if (e.Action == TreeViewAction.ByMouse)
			{
				string Knoten = Convert.ToString(e.Node.Tag);
				if (Operators.CompareString(Knoten, "", false) == 0)
				{
					return;
				}

				if (Operators.CompareString(Strings.Left(Knoten, 3), "IP=", false) == 0)
				{
					PublicIP = Strings.Right(Knoten, Strings.Len(Knoten) - 3);
					btnOK.Enabled = true;
				}

				if (Operators.CompareString(Strings.Left(Knoten, 5), "Name#", false) == 0)
				{
					try
					{
						Cursor = Cursors.WaitCursor;
						// Reverse DNS on the address after "Name#"; a failed lookup is caught
						// below and the node keeps its text.
						string Name = "Name=" + System.Net.Dns.GetHostByAddress(Strings.Right(Knoten, Strings.Len(Knoten) - 5)).HostName.ToString();
						ReplaceText_in_Node(Knoten, Name);
						Cursor = Cursors.Default; // Mauszeiger normal setzen

					}
					catch (Exception ex)
					{
						ProjectData.SetProjectError(ex);
						Exception err = ex;
						ProjectData.ClearProjectError();
					}
				}
			}
		}

		/// <summary>
		/// Replaces the text of every node whose Tag equals Nodetext, searching up to four levels
		/// deep; the tag itself is not changed.
		/// </summary>
		public void ReplaceText_in_Node(string Nodetext, string NewText)
		{
			foreach (TreeNode nod in TreeView1.Nodes)
			{
				if (Operators.CompareString(Convert.ToString(nod.Tag), Nodetext, false) == 0)
				{
					nod.Text = NewText;
				}

				if (nod.Nodes.Count > 0)
				{
					foreach (TreeNode Subnod in nod.Nodes)
					{
						if (Operators.CompareString(Convert.ToString(Subnod.Tag), Nodetext, false) == 0)
						{
							Subnod.Text = NewText;
						}

						if (Subnod.Nodes.Count > 0)
						{
							foreach (TreeNode SubSubnod in Subnod.Nodes)
							{
								if (Operators.CompareString(Convert.ToString(SubSubnod.Tag), Nodetext, false) == 0)
								{
									SubSubnod.Text = NewText;
								}

								if (SubSubnod.Nodes.Count > 0)
								{
									foreach (TreeNode SubSubSubnode in SubSubnod.Nodes)
									{
										if (Operators.CompareString(Convert.ToString(SubSubSubnode.Tag), Nodetext, false) == 0)
										{
											SubSubSubnode.Text = NewText;
										}
									}
								}
							}
						}
					}
				}
			}
		}

		private void Button2_Click(object sender, EventArgs e)
		{
			string IPA = "";
			var lh = System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName());
			System.Net.IPAddress[] addresslist = lh.AddressList;
			if (addresslist.Length == 0)
			{
				return;
			}

			// With one local address its first three bytes become the octets and the scan starts
			// right away.
			if (addresslist.Length == 1)
			{
				IPA = Convert.ToString(addresslist[0]);
				byte[] saddr = addresslist[0].GetAddressBytes();
				txtIP1.Text = Conversions.ToString(saddr[0]);
				txtIP2.Text = Conversions.ToString(saddr[1]);
				txtIP3.Text = Conversions.ToString(saddr[2]);
				Scan();
			}
			else
			{
				// With several addresses the user picks one in frmListe; an empty Eintrag after
				// the dialog means nothing was chosen.
				frmListe Liste = new frmListe();
				Liste.Label1.Text = GlobalFile.Language.GetString("*ChooseIPAddress");
				Liste.Text = GlobalFile.Language.GetString("*ChooseIPAddressTitle");
				Liste.ListBox1.Items.Clear();

				int k;
				var loopTo = checked(addresslist.Length - 1);
				for (k = 0; k <= loopTo; k++)
					Liste.ListBox1.Items.Add(addresslist[k].ToString());
				Liste.Eintrag = "";
				Liste.ListBox1.SelectedIndex = 0;
				Liste.ShowDialog();

				if (Operators.CompareString(Liste.Eintrag, "", false) == 0)
				{
					return;
				}

				IPA = Liste.Eintrag;

				var loopTo1 = checked(addresslist.Length - 1);
				for (k = 0; k <= loopTo1; k++)
				{
					if (Operators.CompareString(addresslist[k].ToString(), IPA, false) == 0)
					{
						byte[] saddr = addresslist[k].GetAddressBytes();
						txtIP1.Text = Conversions.ToString(saddr[0]);
						txtIP2.Text = Conversions.ToString(saddr[1]);
						txtIP3.Text = Conversions.ToString(saddr[2]);
						Scan();
						break;
					}
				}
			}
		}

		/// <summary>
		/// btnOK has DialogResult OK in the designer, so closing here reports OK with PublicIP set.
		/// </summary>
		private void btnOK_Click(object sender, EventArgs e)
		{
			Close();
		}

		private void btnCancel_Click(object sender, EventArgs e)
		{
			Close();
		}
	}
}
