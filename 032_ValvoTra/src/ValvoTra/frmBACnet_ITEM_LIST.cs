/*
 * Runs the BACnet browser window. The search button starts the BACnet client on the entered local
 * address, or sends a new Who-Is once the client is running, and then starts a 500 ms timer. Each
 * tick reads the device and object tables from the client and rebuilds the tree only when their
 * combined row count has changed. Dragging a node turns it into text lines through Zeile. Closing
 * the form stops the timer and then the client.
 */
using System;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using BACnetRuntime;

namespace ValvoTra
{
	/// <summary>
	/// BACnet-Browser (VDF -> Import -> BACnet): sucht mit dem BACnet-Client (128 claBACnetRuntime) ab
	/// der lokalen Adresse die Geräte (Who-Is) und zeigt ihre Objekte im Baum (Wurzel, Geräte,
	/// Objekte; frmSearchBacNet sucht darin). Gezogene Objekte werden VDF_INSERT;BACNET-Zeilen, wie
	/// die VDF sie beim Ablegen liest: Kanal;IP;Geräte-ID;Instanz;Name;Objekttyp;Segmente;Textlänge;Datenbereich.
	/// </summary>
	public partial class frmBACnet_ITEM_LIST : Form
	{
		internal TreeView tvMain = new TreeView { Dock = DockStyle.Fill, HideSelection = false };
		internal TextBox txtLokaleAdresse = new TextBox { Width = 120 };
		internal Button btnSuchen = new Button { AutoSize = true };
		internal Button btnTextSuchen = new Button { AutoSize = true };
		private readonly Timer tmrAnzeigen = new Timer { Interval = 500 };
		private claBACnetRuntime m_Client;
		/// <summary>
		/// Starts at -1, which no row count can equal, so the first tick always builds the tree.
		/// </summary>
		private int m_Objekte = -1;

		public frmBACnet_ITEM_LIST()
		{
			Text = GlobalFile.Language.GetString("*frmBACnet_ITEM_LIST");
			Size = new System.Drawing.Size(520, 600);
			btnSuchen.Text = GlobalFile.Language.GetString("*btnSearch");
			btnTextSuchen.Text = GlobalFile.Language.GetString("*frmSearch");
			FlowLayoutPanel oben = new FlowLayoutPanel { Dock = DockStyle.Top, Height = 32 };
			oben.Controls.AddRange(new Control[] { new Label { Text = "IP", AutoSize = true }, txtLokaleAdresse, btnSuchen, btnTextSuchen });
			Controls.Add(tvMain);
			Controls.Add(oben);
			tvMain.Nodes.Add("BACnet");
			btnSuchen.Click += btnSuchen_Click;
			btnTextSuchen.Click += btnTextSuchen_Click;
			tmrAnzeigen.Tick += tmrAnzeigen_Tick;
			tvMain.ItemDrag += tvMain_ItemDrag;
			FormClosing += frmBACnet_ITEM_LIST_FormClosing;
		}

		// Kanal (Kopplung) der gezogenen Variablen, wie beim SNMP-Browser.
		public int KanalNr { get; set; }

		private void btnSuchen_Click(object sender, EventArgs e)
		{
			if (m_Client == null)
			{
				m_Client = claBACnetRuntime.getInstance();
				m_Client.SetWithDeviceScan(true);
				m_Client.SetWithProperties(false);
				if (!m_Client.StartClient(txtLokaleAdresse.Text.Trim()))
				{
					// The field is reset so that the next click tries to start the client again
					// instead of sending Who-Is through a failed client.
					m_Client = null;
					MessageBox.Show(GlobalFile.Language.GetString("*ConnectionFailed"));
					return;
				}
			}
			else
				m_Client.SendWhoIs();
			tmrAnzeigen.Start();
		}

		private void btnTextSuchen_Click(object sender, EventArgs e)
		{
			new frmSearchBacNet(ref tvMain).Show(this);
		}

		// Baut den Baum neu, wenn neue Geräte oder Objekte gemeldet sind.
		private void tmrAnzeigen_Tick(object sender, EventArgs e)
		{
			// Ticks only occur after a successful start, so m_Client is set here.
			DataTable geräte = m_Client.GetDeviceNames();
			DataTable objekte = m_Client.GetDevicesObjectNames();
			// Only the sum is compared. A change that keeps the total equal, such as one device
			// replaced by another, does not rebuild the tree.
			if (geräte.Rows.Count + objekte.Rows.Count == m_Objekte) return;
			m_Objekte = geräte.Rows.Count + objekte.Rows.Count;
			TreeNode wurzel = tvMain.Nodes[0];
			wurzel.Nodes.Clear();
			foreach (DataRow g in geräte.Rows)
			{
				TreeNode gerät = wurzel.Nodes.Add(g["DeviceID"] + " " + g["DeviceDescription"] + " (" + g["Ip-Address"] + ")");
				// The DataRows are kept in the Tag properties because the drag handler builds its
				// lines from them.
				gerät.Tag = g;
				// Objects are attached to a device by matching DeviceID in a DataTable filter
				// expression.
				foreach (DataRow o in objekte.Select("DeviceID = " + g["DeviceID"]))
					gerät.Nodes.Add(new TreeNode(o["ObjectUserDescription"] + " - " + o["ObjectTypeDescription"] + " " + o["ObjectInstance"]) { Tag = o });
			}
			wurzel.Expand();
			foreach (TreeNode gerät in wurzel.Nodes) gerät.Expand();
			// An existing selection is kept across rebuilds; the root is selected only when
			// nothing is selected.
			if (tvMain.SelectedNode == null) tvMain.SelectedNode = wurzel;
		}

		private void tvMain_ItemDrag(object sender, ItemDragEventArgs e)
		{
			TreeNode n = (TreeNode)e.Item;
			// An object node, whose Tag and whose parent's Tag are both DataRows, gives one line.
			// Any other node gives one line per child, so dragging a device drags all its objects.
			string text = string.Concat((n.Tag is DataRow && n.Parent != null && n.Parent.Tag is DataRow ? new[] { n } : n.Nodes.Cast<TreeNode>()).Select(o => Zeile((DataRow)o.Parent.Tag, (DataRow)o.Tag)));
			// A device with no objects produces empty text and starts no drag.
			if (text.Length > 0) tvMain.DoDragDrop(text, DragDropEffects.Copy);
		}

		// Segmente nach dem Objekttyp: analog REAL (4), binär BOOLEAN (1), Mehrstufen DINT (2), sonst VDF Absolut (8).
		internal string Zeile(DataRow gerät, DataRow objekt)
		{
			// The unboxing cast requires the column to hold a uint.
			uint typ = (uint)objekt["ObjectType"];
			// Types 0 to 2 give 4, 3 to 5 give 1, 13, 14 and 19 give 2, and all others give 8.
			// Example: type 4 gives 1 and type 8 gives 8.
			int segmente = typ <= 2 ? 4 : typ <= 5 ? 1 : typ == 13 || typ == 14 || typ == 19 ? 2 : 8;
			// Each line ends with "\r", so several dragged objects form one multi-line string.
			return "VDF_INSERT;BACNET;" + KanalNr + ";" + gerät["Ip-Address"] + ";" + gerät["DeviceID"] + ";" + objekt["ObjectInstance"] + ";" + objekt["ObjectUserDescription"] + ";" + objekt["ObjectTypeDescription"] + ";" + segmente + ";0;" + typ + "\r";
		}

		private void frmBACnet_ITEM_LIST_FormClosing(object sender, FormClosingEventArgs e)
		{
			// The timer is stopped first so that no tick can query a stopped client.
			tmrAnzeigen.Stop();
			if (m_Client != null) m_Client.StopClient();
		}
	}
}
