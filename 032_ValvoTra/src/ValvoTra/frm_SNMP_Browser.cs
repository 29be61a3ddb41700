/*
 * Shows a window that finds SNMP agents and browses their values. A scan probes either one named
 * host or an IPv4 octet range; each range address is probed on BackgroundWorker1 through
 * CheckSNMP, which sends an SNMP v1 Get of three system values. Agents that answer are listed in
 * ListBox1 as "host:port", a separator and their values. Selecting a listed agent parses host and
 * port back out of that line and runs GetNext on BackgroundWorker2, which walks the OID subtree
 * and fills ListView1 with name, type and value rows that can be dragged out as
 * semicolon-separated text. The UI thread waits on each worker by pumping Application.DoEvents,
 * data passes through the shared fields globSIP, GlobHost, GlobPort and GlobStartOID plus the
 * ChancelIP flag, and a timer starts one scan shortly after the form opens.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using SnmpSharpNet;
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Design;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using ValvoTra.My;


namespace ValvoTra
{
	[DesignerGenerated()]
	public class frm_SNMP_Browser : Form
	{
		/// <summary>
		/// Registers the Load and FormClosing handlers and sets the shared-state defaults before
		/// InitializeComponent creates the controls. The control properties' setters then attach
		/// the remaining event handlers.
		/// </summary>
		public frm_SNMP_Browser()
		{
			base.FormClosing += this.frm_SNMP_Browser_FormClosing;
			base.Load += this.frm_SNMP_Browser_Load;
			// Chr(160) is the non-breaking space. CheckSNMP writes it after "host:port" and
			// ListBox1_SelectedIndexChanged splits on it, so both must keep using this one field.
			this.Trennzeichen = Conversions.ToString(Strings.Chr(160));
			// Inserted into every drag line by ListView1_MouseDown, directly after the OID text.
			this.MyComment = "//insert comment here";
			this.globSIP = "";
			this.GlobHost = "";
			// Standard SNMP agent port, matching the Port box's default text.
			this.GlobPort = 161;
			this.GlobStartOID = "";
			this.ChancelIP = false;
			this.InitializeComponent();
		}
		
		/// <summary>
		/// Each control property with a backing field follows one pattern: the setter unhooks the
		/// handler from the old control and hooks it onto the new one. The assignments in
		/// InitializeComponent are therefore what wire up the click, text, mouse and worker
		/// handlers.
		/// </summary>
		internal virtual Button btnOK { get { return _btnOK; } [MethodImpl(MethodImplOptions.Synchronized)] set { EventHandler eventHandler = btnOK_Click; if (_btnOK != null) { _btnOK.Click -= eventHandler; } _btnOK = value; if (_btnOK != null) { _btnOK.Click += eventHandler; } } }

		
		internal virtual Button btnChancelIP { get { return _btnChancelIP; } [MethodImpl(MethodImplOptions.Synchronized)] set { EventHandler eventHandler = btnChancelIP_Click; if (_btnChancelIP != null) { _btnChancelIP.Click -= eventHandler; } _btnChancelIP = value; if (_btnChancelIP != null) { _btnChancelIP.Click += eventHandler; } } }

		
		internal virtual ListView ListView1 { get { return _ListView1; } [MethodImpl(MethodImplOptions.Synchronized)] set { MouseEventHandler eventHandler = ListView1_MouseDown; if (_ListView1 != null) { _ListView1.MouseDown -= eventHandler; } _ListView1 = value; if (_ListView1 != null) { _ListView1.MouseDown += eventHandler; } } }

		
		internal virtual GroupBox GroupBox1 { get; [MethodImpl(MethodImplOptions.Synchronized)] set; }

		
		/// <summary>
		/// All four start-octet boxes share IP_TextChanged, which clamps their text to 0 through
		/// 255. The end-octet boxes have plain properties and no such handler.
		/// </summary>
		internal virtual TextBox IP_Start_4 { get { return _IP_Start_4; } [MethodImpl(MethodImplOptions.Synchronized)] set { EventHandler eventHandler = IP_TextChanged; if (_IP_Start_4 != null) { _IP_Start_4.TextChanged -= eventHandler; } _IP_Start_4 = value; if (_IP_Start_4 != null) { _IP_Start_4.TextChanged += eventHandler; } } }

		
		internal virtual TextBox IP_Start_3 { get { return _IP_Start_3; } [MethodImpl(MethodImplOptions.Synchronized)] set { EventHandler eventHandler = IP_TextChanged; if (_IP_Start_3 != null) { _IP_Start_3.TextChanged -= eventHandler; } _IP_Start_3 = value; if (_IP_Start_3 != null) { _IP_Start_3.TextChanged += eventHandler; } } }

		
		internal virtual TextBox IP_Start_2 { get { return _IP_Start_2; } [MethodImpl(MethodImplOptions.Synchronized)] set { EventHandler eventHandler = IP_TextChanged; if (_IP_Start_2 != null) { _IP_Start_2.TextChanged -= eventHandler; } _IP_Start_2 = value; if (_IP_Start_2 != null) { _IP_Start_2.TextChanged += eventHandler; } } }

		
		internal virtual TextBox IP_Start_1 { get { return _IP_Start_1; } [MethodImpl(MethodImplOptions.Synchronized)] set { EventHandler eventHandler = IP_TextChanged; if (_IP_Start_1 != null) { _IP_Start_1.TextChanged -= eventHandler; } _IP_Start_1 = value; if (_IP_Start_1 != null) { _IP_Start_1.TextChanged += eventHandler; } } }

		
		internal virtual GroupBox GroupBox2 { get; [MethodImpl(MethodImplOptions.Synchronized)] set; }

		
		internal virtual TextBox IP_End_4 { get; [MethodImpl(MethodImplOptions.Synchronized)] set; }

		
		internal virtual TextBox IP_End_3 { get; [MethodImpl(MethodImplOptions.Synchronized)] set; }

		
		internal virtual TextBox IP_End_2 { get; [MethodImpl(MethodImplOptions.Synchronized)] set; }

		
		internal virtual TextBox IP_End_1 { get; [MethodImpl(MethodImplOptions.Synchronized)] set; }

		
		internal virtual GroupBox GroupBox3 { get; [MethodImpl(MethodImplOptions.Synchronized)] set; }

		
		internal virtual TextBox NamedAddress { get; [MethodImpl(MethodImplOptions.Synchronized)] set; }

		
		internal virtual Button btnRefresh { get { return _btnRefresh; } [MethodImpl(MethodImplOptions.Synchronized)] set { EventHandler eventHandler = btnRefresh_Click; if (_btnRefresh != null) { _btnRefresh.Click -= eventHandler; } _btnRefresh = value; if (_btnRefresh != null) { _btnRefresh.Click += eventHandler; } } }

		
		internal virtual GroupBox GroupBox4 { get; [MethodImpl(MethodImplOptions.Synchronized)] set; }

		
		internal virtual TextBox Port { get; [MethodImpl(MethodImplOptions.Synchronized)] set; }

		
		internal virtual ListBox ListBox1 { get { return _ListBox1; } [MethodImpl(MethodImplOptions.Synchronized)] set { EventHandler eventHandler = ListBox1_SelectedIndexChanged; if (_ListBox1 != null) { _ListBox1.SelectedIndexChanged -= eventHandler; } _ListBox1 = value; if (_ListBox1 != null) { _ListBox1.SelectedIndexChanged += eventHandler; } } }

		
		internal virtual Label Label1 { get; [MethodImpl(MethodImplOptions.Synchronized)] set; }

		
		internal virtual GroupBox GroupBox5 { get; [MethodImpl(MethodImplOptions.Synchronized)] set; }

		
		internal virtual TextBox StartOID { get; [MethodImpl(MethodImplOptions.Synchronized)] set; }

		
		/// <summary>
		/// BackgroundWorker1 probes one address per run. Only DoWork and ProgressChanged are
		/// hooked, and btnRefresh_Click polls IsBusy instead of handling completion.
		/// </summary>
		internal virtual BackgroundWorker BackgroundWorker1 { get { return _BackgroundWorker1; } [MethodImpl(MethodImplOptions.Synchronized)] set { ProgressChangedEventHandler eventHandler = BackgroundWorker1_ProgressChanged; DoWorkEventHandler eventHandler2 = BackgroundWorker1_DoWork; if (_BackgroundWorker1 != null) { _BackgroundWorker1.ProgressChanged -= eventHandler; _BackgroundWorker1.DoWork -= eventHandler2; } _BackgroundWorker1 = value; if (_BackgroundWorker1 != null) { _BackgroundWorker1.ProgressChanged += eventHandler; _BackgroundWorker1.DoWork += eventHandler2; } } }

		
		/// <summary>
		/// BackgroundWorker2 runs the OID walk. Its completion handler is hooked but empty, because
		/// ListBox1_SelectedIndexChanged does the post-processing once its IsBusy loop ends.
		/// </summary>
		internal virtual BackgroundWorker BackgroundWorker2 { get { return _BackgroundWorker2; } [MethodImpl(MethodImplOptions.Synchronized)] set { RunWorkerCompletedEventHandler eventHandler = BackgroundWorker2_RunWorkerCompleted; ProgressChangedEventHandler eventHandler2 = BackgroundWorker2_ProgressChanged; DoWorkEventHandler eventHandler3 = BackgroundWorker2_DoWork; if (_BackgroundWorker2 != null) { _BackgroundWorker2.RunWorkerCompleted -= eventHandler; _BackgroundWorker2.ProgressChanged -= eventHandler2; _BackgroundWorker2.DoWork -= eventHandler3; } _BackgroundWorker2 = value; if (_BackgroundWorker2 != null) { _BackgroundWorker2.RunWorkerCompleted += eventHandler; _BackgroundWorker2.ProgressChanged += eventHandler2; _BackgroundWorker2.DoWork += eventHandler3; } } }

		
		internal virtual Button btnChancelOID { get { return _btnChancelOID; } [MethodImpl(MethodImplOptions.Synchronized)] set { EventHandler eventHandler = btnChancelOID_Click; if (_btnChancelOID != null) { _btnChancelOID.Click -= eventHandler; } _btnChancelOID = value; if (_btnChancelOID != null) { _btnChancelOID.Click += eventHandler; } } }

		
		/// <summary>
		/// Timer1 is enabled at design time with a 250 ms interval; its first tick disables it and
		/// starts one scan.
		/// </summary>
		internal virtual Timer Timer1 { get { return _Timer1; } [MethodImpl(MethodImplOptions.Synchronized)] set { EventHandler eventHandler = Timer1_Tick; if (_Timer1 != null) { _Timer1.Tick -= eventHandler; } _Timer1 = value; if (_Timer1 != null) { _Timer1.Tick += eventHandler; } } }

		
		internal virtual GroupBox GroupBox6 { get; [MethodImpl(MethodImplOptions.Synchronized)] set; }

		
		internal virtual TextBox txtbcommunity { get; [MethodImpl(MethodImplOptions.Synchronized)] set; }

		/// <summary>
		/// Keeps one form per process: the cached instance is reused until it is disposed, after
		/// which a new one is created and cached. Callers that want the single window should use
		/// this rather than the constructor.
		/// </summary>
		public static frm_SNMP_Browser getInstance()
		{
			if (frm_SNMP_Browser.CurrentInstance != null && !frm_SNMP_Browser.CurrentInstance.IsDisposed)
			{
				return frm_SNMP_Browser.CurrentInstance;
			}
			frm_SNMP_Browser.CurrentInstance = new frm_SNMP_Browser();
			return frm_SNMP_Browser.CurrentInstance;
		}

		
		
		/// <summary>
		/// Written into each drag line between the comment text and the type; this form only reads
		/// it.
		/// </summary>
		public int KanalNr
		{
			get
			{
				return this.m_Kanalnr;
			}
			set
			{
				this.m_Kanalnr = value;
			}
		}

		/// <summary>
		/// Runs a scan. With a name in NamedAddress it probes only that host, synchronously on the
		/// UI thread with a 1000 ms timeout. Otherwise it walks the start-to-end IPv4 range,
		/// running one BackgroundWorker1 probe per address with a 500 ms timeout while the UI keeps
		/// pumping messages.
		/// </summary>
		private void btnRefresh_Click(object sender, EventArgs e)
		{
			try
			{
				int port = 0;
				// A blank or non-numeric port leaves port at 0, which leads to the error message
				// and a reset of the box to 161.
				try
				{
					port = Convert.ToInt32(this.Port.Text);
				}
				catch (Exception ex)
				{
					ProjectData.SetProjectError(ex);
					ProjectData.ClearProjectError();
				}
				if (port > 0)
				{
					// Inputs are locked for the scan and reopened in the finally block, even if
					// parsing or probing throws.
					this.ChancelIP = false;
					this.btnRefresh.Visible = false;
					this.ListView1.Items.Clear();
					this.ListBox1.Items.Clear();
					this.ListBox1.Enabled = false;
					this.GroupBox1.Enabled = false;
					this.GroupBox2.Enabled = false;
					this.GroupBox3.Enabled = false;
					this.GroupBox4.Enabled = false;
					this.GroupBox5.Enabled = false;
					if (this.NamedAddress.Text != null && this.NamedAddress.Text.Length > 0)
					{
						string text = "";
						string community = this.txtbcommunity.Text;
						text = this.CheckSNMP(this.NamedAddress.Text, port, 1000, community);
						if (text != null && text.Length > 0)
						{
							this.ListBox1.Items.Add(text);
						}
					}
					else
					{
						// Convert.ToByte throws for text outside 0 through 255 or for non-numeric
						// text. The outer catch swallows this, so the scan does nothing.
						int[] ipStart = new int[4];
						int[] ipEnd = new int[4];
						ipStart[0] = Convert.ToByte(this.IP_Start_1.Text);
						ipStart[1] = Convert.ToByte(this.IP_Start_2.Text);
						ipStart[2] = Convert.ToByte(this.IP_Start_3.Text);
						ipStart[3] = Convert.ToByte(this.IP_Start_4.Text);
						ipEnd[0] = Convert.ToByte(this.IP_End_1.Text);
						ipEnd[1] = Convert.ToByte(this.IP_End_2.Text);
						ipEnd[2] = Convert.ToByte(this.IP_End_3.Text);
						ipEnd[3] = Convert.ToByte(this.IP_End_4.Text);
						this.BackgroundWorker1.WorkerReportsProgress = true;
						this.BackgroundWorker1.WorkerSupportsCancellation = true;
						this.btnChancelIP.Visible = true;
						for (int i = ipStart[0]; i <= ipEnd[0]; i++)
						{
							for (int j = ipStart[1]; j <= ipEnd[1]; j++)
							{
								for (int k = ipStart[2]; k <= ipEnd[2]; k++)
								{
									for (int m = ipStart[3]; m <= ipEnd[3]; m++)
									{
										string address = i.ToString() + "." + j.ToString() + "." + k.ToString() + "." + m.ToString();
										this.Label1.Text = "Check for " + address;
										this.Label1.Invalidate();
										this.Label1.Refresh();
										// globSIP hands the address to BackgroundWorker1_DoWork,
										// so only one probe may run at a time; the busy loop below
										// ensures that.
										this.globSIP = address;
										this.BackgroundWorker1.RunWorkerAsync();
										// Application.DoEvents lets ProgressChanged add a found
										// server to ListBox1 and lets btnChancelIP_Click set
										// ChancelIP while the worker runs.
										while (this.BackgroundWorker1.IsBusy)
										{
											Application.DoEvents();
										}
										// Cancel is only seen after the current probe ends; these
										// checks then break out of all four loops in turn.
										if (this.ChancelIP)
										{
											break;
										}
									}
									if (this.ChancelIP)
									{
										break;
									}
								}
								if (this.ChancelIP)
								{
									break;
								}
							}
							if (this.ChancelIP)
							{
								break;
							}
						}
					}
				}
				else
				{
					Interaction.MsgBox(GlobalFile.Language.GetString("*frm_SNMP_unknown_PORTNR"), MsgBoxStyle.Critical, null);
					this.Port.Text = "161";
				}
			}
			catch (Exception ex2)
			{
				ProjectData.SetProjectError(ex2);
				ProjectData.ClearProjectError();
			}
			finally
			{
				this.btnChancelIP.Visible = false;
				this.btnRefresh.Visible = true;
				this.GroupBox1.Enabled = true;
				this.GroupBox2.Enabled = true;
				this.GroupBox3.Enabled = true;
				this.GroupBox4.Enabled = true;
				this.GroupBox5.Enabled = true;
			}
			// The title reports how many lines ListBox1 holds, including the single line from a
			// named-host probe.
			this.Cursor = Cursors.Default;
			this.ListBox1.Enabled = true;
			this.Text = GlobalFile.Language.GetString("*frm_SNMP_Browser") + " " + Conversions.ToString(this.ListBox1.Items.Count) + " SNMP Server found ";
		}

		/// <summary>
		/// Runs on the worker thread. It reads the port and community from the boxes again and
		/// probes globSIP with a 500 ms timeout.
		/// </summary>
		private void BackgroundWorker1_DoWork(object sender, DoWorkEventArgs e)
		{
			string text = "";
			int port = Convert.ToInt32(this.Port.Text);
			try
			{
				string community = this.txtbcommunity.Text;
				text = this.CheckSNMP(this.globSIP, port, 500, community);
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				ProjectData.ClearProjectError();
			}
			// Only agents that answered are reported. An empty string or the null returned by a
			// failed CheckSNMP is dropped.
			if (text != null && text.Length > 0)
			{
				this.BackgroundWorker1.ReportProgress(0, text);
			}
		}

		/// <summary>
		/// Runs on the UI thread, where BackgroundWorker raises ProgressChanged, and appends the
		/// reported line to the server list.
		/// </summary>
		private void BackgroundWorker1_ProgressChanged(object sender, ProgressChangedEventArgs e)
		{
			string text = "";
			text = Conversions.ToString(e.UserState);
			if (text != null && text.Length > 0)
			{
				this.ListBox1.Items.Add(text);
				this.ListBox1.Invalidate();
				this.ListBox1.Refresh();
			}
		}

		
		public string CheckSNMP(string Host, int Port, int Timeout, string Community = "public")
		{
			string result;
			try
			{
				string[] requestOids = new string[]
				{
					"1.3.6.1.2.1.1.1.0",
					"1.3.6.1.2.1.1.5.0",
					"1.3.6.1.2.1.1.6.0"
				};
				// A null or blank community falls back to "public".
				if (Community == null || Strings.Trim(Community).Length < 1)
				{
					Community = "public";
				}
				SimpleSnmp simpleSnmp = new SimpleSnmp(Host, Community);
				simpleSnmp.PeerPort = Port;
				if (!simpleSnmp.Valid)
				{
					result = "";
				}
				else
				{
					simpleSnmp.Timeout = Timeout;
					Dictionary<Oid, AsnType> dictionary = simpleSnmp.Get(SnmpVersion.Ver1, requestOids);
					// If the Get gets no reply, one GetNext from the StartOID box's OID is tried,
					// so an agent that answers only that still counts as found.
					if (dictionary == null)
					{
						dictionary = simpleSnmp.GetNext(SnmpVersion.Ver1, requestOids = new string[]
						{
							new Oid(this.StartOID.Text).ToString()
						});
					}
					if (dictionary != null)
					{
						string text = Host + ":" + Conversions.ToString(Port) + this.Trennzeichen + " ";
						// Values are joined in the dictionary's enumeration order; the keys are
						// not included.
						foreach (KeyValuePair<Oid, AsnType> current in dictionary)
						{
							text = text + current.Value.ToString() + " ";
						}
						result = text.Trim();
					}
					else
					{
						result = "";
					}
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				result = null;
				ProjectData.ClearProjectError();
			}
			return result;
		}

		/// <summary>
		/// Walks the subtree under startOID with repeated SNMP v1 GetNext requests and reports
		/// every entry as "name\ttype\tvalue" through BackgroundWorker2.ReportProgress. It must
		/// therefore run inside BackgroundWorker2 with WorkerReportsProgress set, as
		/// ListBox1_SelectedIndexChanged arranges. The walk stops when a reply is missing, a key
		/// falls outside the subtree, cancellation is pending or an exception is thrown. Exceptions
		/// are swallowed and the return value is always null.
		/// </summary>
		public object GetNext(string Host, int Port, string startOID, string Community = "public")
		{
			try
			{
				if (Community == null || Strings.Trim(Community).Length < 1)
				{
					Community = "public";
				}
				Oid oid = new Oid(startOID);
				// oid stays fixed as the subtree root, while lastOid moves forward to the last key
				// received so that each request continues from there.
				Oid lastOid = oid;
				bool walking = true;
				SimpleSnmp simpleSnmp = new SimpleSnmp(Host, Community);
				simpleSnmp.PeerPort = Port;
				if (simpleSnmp.Valid)
				{
					bool cancelled = false;
					while (walking && !cancelled)
					{
						Dictionary<Oid, AsnType> dictionary = simpleSnmp.GetNext(SnmpVersion.Ver1, new string[]
						{
							lastOid.ToString()
						});
						if (dictionary != null)
						{
							foreach (KeyValuePair<Oid, AsnType> current in dictionary)
							{
								// IsRootOf keeps only keys inside the starting subtree, and the
								// first key outside it ends the walk. For example, a walk from
								// 1.3.6.1.2.1.1 stops at the first key under 1.3.6.1.2.1.2.
								if (oid.IsRootOf(current.Key))
								{
									string text = "";
									text = current.Key.ToString();
									text = this.GetOID_ClearName(text);
									string entry = "";
									entry = string.Concat(new string[]
									{
										text,
										"\t",
										SnmpConstants.GetTypeName(current.Value.Type),
										"\t",
										current.Value.ToString()
									});
									this.BackgroundWorker2.ReportProgress(0, entry);
									// Cancellation is checked after each reported entry, so the
									// entry being reported when btnChancelOID is clicked still
									// reaches the list.
									if (this.BackgroundWorker2.CancellationPending)
									{
										cancelled = true;
										break;
									}
									lastOid = current.Key;
								}
								else
								{
									walking = false;
								}
							}
						}
						else
						{
							walking = false;
						}
					}
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				ProjectData.ClearProjectError();
			}
			return null;
		}

		/// <summary>
		/// Maps an exact OID string to a MIB object name from a fixed table. Any other string,
		/// including a child of a listed OID, comes back unchanged. For example,
		/// "1.3.6.1.2.1.1.5.0" gives "sysName", while "1.3.6.1.2.1.2.1.0" is returned as is.
		/// </summary>
		public string GetOID_ClearName(string OID)
		{
			string result = OID;
			switch (OID)
			{
			case "1.3.6.1.2.1.1.1.0":
				result = "sysDescr";
				break;
			case "1.3.6.1.2.1.1.2.0":
				result = "sysObjectID";
				break;
			case "1.3.6.1.2.1.1.3.0":
				result = "sysUpTime";
				break;
			case "1.3.6.1.2.1.1.4.0":
				result = "sysContact";
				break;
			case "1.3.6.1.2.1.1.5.0":
				result = "sysName";
				break;
			case "1.3.6.1.2.1.1.6.0":
				result = "sysLocation";
				break;
			case "1.3.6.1.2.1.1.7.0":
				result = "sysServices";
				break;
			case "1.3.6.1.2.1.1.8.0":
				result = "sysServices";
				break;
			case "1.3.6.1.2.1.1.9.0":
				result = "sysORTable";
				break;
			case "1.3.6.1.2.1.1.9.1.0":
				result = "sysOREntry";
				break;
			case "1.3.6.1.2.1.1.9.1.1.0":
				result = "sysORIndex";
				break;
			case "1.3.6.1.2.1.1.9.1.2.0":
				result = "sysORID";
				break;
			case "1.3.6.1.2.1.1.9.1.3.0":
				result = "sysORDescr";
				break;
			case "1.3.6.1.2.1.1.9.1.4.0":
				result = "sysORUpTime";
				break;
			case "1.3.6.1.2.1.11.0":
				result = "snmp";
				break;
			case "1.3.6.1.2.1.11.1.0":
				result = "snmpInPkts";
				break;
			case "1.3.6.1.2.1.11.2.0":
				result = "snmpOutPkts";
				break;
			case "1.3.6.1.2.1.11.3.0":
				result = "snmpInBadVersions";
				break;
			case "1.3.6.1.2.1.11.4.0":
				result = "snmpInBadCommunityNames";
				break;
			case "1.3.6.1.2.1.11.5.0":
				result = "snmpInBadCommunityUses";
				break;
			case "1.3.6.1.2.1.11.6.0":
				result = "snmpInASNParseErrs";
				break;
			case "1.3.6.1.2.1.11.8.0":
				result = "snmpInTooBigs";
				break;
			case "1.3.6.1.2.1.11.9.0":
				result = "snmpInNoSuchNames";
				break;
			case "1.3.6.1.2.1.11.10.0":
				result = "snmpInBadValues";
				break;
			case "1.3.6.1.2.1.11.11.0":
				result = "snmpInReadOnlys";
				break;
			case "1.3.6.1.2.1.11.12.0":
				result = "snmpInGenErrs";
				break;
			case "1.3.6.1.2.1.11.13.0":
				result = "snmpInTotalReqVars";
				break;
			case "1.3.6.1.2.1.11.14.0":
				result = "snmpInTotalSetVars";
				break;
			case "1.3.6.1.2.1.11.15.0":
				result = "snmpInGetRequests";
				break;
			case "1.3.6.1.2.1.11.16.0":
				result = "snmpInGetNexts";
				break;
			case "1.3.6.1.2.1.11.17.0":
				result = "snmpInSetRequests";
				break;
			case "1.3.6.1.2.1.11.18.0":
				result = "snmpInGetResponses";
				break;
			case "1.3.6.1.2.1.11.19.0":
				result = "snmpInTraps";
				break;
			case "1.3.6.1.2.1.11.20.0":
				result = "snmpOutTooBigs";
				break;
			case "1.3.6.1.2.1.11.21.0":
				result = "snmpOutNoSuchNames";
				break;
			case "1.3.6.1.2.1.11.22.0":
				result = "snmpOutBadValues";
				break;
			case "1.3.6.1.2.1.11.24.0":
				result = "snmpOutGenErrs";
				break;
			case "1.3.6.1.2.1.11.25.0":
				result = "snmpOutGetRequests";
				break;
			case "1.3.6.1.2.1.11.26.0":
				result = "snmpOutGetNexts";
				break;
			case "1.3.6.1.2.1.11.27.0":
				result = "snmpOutSetRequests";
				break;
			case "1.3.6.1.2.1.11.28.0":
				result = "snmpOutGetResponses";
				break;
			case "1.3.6.1.2.1.11.29.0":
				result = "snmpOutTraps";
				break;
			case "1.3.6.1.2.1.11.30.0":
				result = "snmpEnableAuthenTraps";
				break;
			case "1.3.6.1.2.1.11.31.0":
				result = "snmpSilentDrops";
				break;
			case "1.3.6.1.2.1.11.32.0":
				result = "snmpProxyDrops";
				break;
			case "1.3.6.1.6.3.1":
				result = "snmpMIB";
				break;
			case "1.3.6.1.6.3.1.1":
				result = "snmpMIBObjects";
				break;
			case "1.3.6.1.6.3.1.1.4":
				result = "snmpTrap";
				break;
			case "1.3.6.1.6.3.1.1.4.1.0":
				result = "snmpTrapOID";
				break;
			case "1.3.6.1.6.3.1.1.4.3.0":
				result = "snmpTrapEnterprise";
				break;
			case "1.3.6.1.6.3.1.1.5.0":
				result = "snmpTraps";
				break;
			case "1.3.6.1.6.3.1.1.5.1.0":
				result = "coldStart";
				break;
			case "1.3.6.1.6.3.1.1.5.2.0":
				result = "warmStart";
				break;
			case "1.3.6.1.6.3.1.1.5.5.0":
				result = "authenticationFailure";
				break;
			case "1.3.6.1.6.3.1.1.6.0":
				result = "snmpSet";
				break;
			case "1.3.6.1.6.3.1.1.6.1.0":
				result = "snmpSetSerialNo";
				break;
			case "1.3.6.1.6.3.1.2.0":
				result = "snmpMIBConformance";
				break;
			case "1.3.6.1.6.3.1.2.1.0":
				result = "snmpMIBCompliances";
				break;
			case "1.3.6.1.6.3.1.2.1.2.0":
				result = "snmpBasicCompliance";
				break;
			case "1.3.6.1.6.3.1.2.1.3.0":
				result = "snmpBasicComplianceRev2";
				break;
			case "1.3.6.1.6.3.1.2.2.0":
				result = "snmpMIBGroups";
				break;
			case "1.3.6.1.6.3.1.2.2.5.0":
				result = "snmpSetGroup";
				break;
			case "1.3.6.1.6.3.1.2.2.6.0":
				result = "systemGroup";
				break;
			case "1.3.6.1.6.3.1.2.2.7.0":
				result = "snmpBasicNotificationsGroup";
				break;
			case "1.3.6.1.6.3.1.2.2.8.0":
				result = "snmpGroup";
				break;
			case "1.3.6.1.6.3.1.2.2.9.0":
				result = "snmpCommunityGroup";
				break;
			case "1.3.6.1.6.3.1.2.2.10.0":
				result = "snmpObsoleteGroup";
				break;
			case "1.3.6.1.6.3.1.2.2.11.0":
				result = "snmpWarmStartNotificationGroup ";
				break;
			case "1.3.6.1.6.3.1.2.2.12.0":
				result = "snmpNotificationGroup  ";
				break;
			}
			return result;
		}

		
		/// <summary>
		/// Normalises an octet box. Numbers below 0 become "0" and numbers above 255 become "255".
		/// Empty or non-numeric text, or text too large for Int32, becomes "0". In-range text is
		/// written back unchanged. For example, "300" becomes "255" and "abc" becomes "0".
		/// </summary>
		public void CheckIPBox(TextBox TB)
		{
			string text = "";
			text = TB.Text;
			if (text != null && text.Length > 0)
			{
				try
				{
					int value = Convert.ToInt32(text);
					if (value < 0)
					{
						text = "0";
					}
					if (value > 255)
					{
						text = "255";
					}
				}
				catch (Exception ex)
				{
					ProjectData.SetProjectError(ex);
					text = "0";
					ProjectData.ClearProjectError();
				}
			}
			else
			{
				text = "0";
			}
			TB.Text = text;
		}

		/// <summary>
		/// Shared by the four IP_Start boxes; the sender is the box whose text changed.
		/// </summary>
		private void IP_TextChanged(object sender, EventArgs e)
		{
			this.CheckIPBox((TextBox)sender);
		}

		/// <summary>
		/// Selecting a found server starts a walk of its OID tree. Host and port come from the list
		/// line, and the start OID comes from the box, defaulting to 1.3.6.1. All three reach
		/// BackgroundWorker2_DoWork through GlobHost, GlobPort and GlobStartOID.
		/// </summary>
		private void ListBox1_SelectedIndexChanged(object sender, EventArgs e)
		{
			try
			{
				if (this.ListBox1.SelectedItem != null)
				{
					string text = "";
					text = this.ListBox1.SelectedItem.ToString();
					if (text != null && text.Length > 0)
					{
						string host = "";
						// The line is split on Trennzeichen and then on ":" to get the host and
						// port written by CheckSNMP. If there is no port part, indexing parts[1]
						// throws, the exception is swallowed, and the walk is skipped.
						string[] parts = Strings.Split(text, this.Trennzeichen, -1, CompareMethod.Binary);
						if (parts.Length > 0)
						{
							text = parts[0];
							parts = Strings.Split(text, ":", -1, CompareMethod.Binary);
							if (parts.Length > 0)
							{
								string startOid = this.StartOID.Text;
								if (startOid == null || startOid.Trim().Length < 1)
								{
									startOid = "1.3.6.1";
									this.StartOID.Text = startOid;
								}
								host = parts[0];
								this.GlobHost = parts[0];
								this.GlobPort = Conversions.ToInteger(parts[1]);
								this.GlobStartOID = startOid;
								this.BackgroundWorker2.WorkerReportsProgress = true;
								this.BackgroundWorker2.WorkerSupportsCancellation = true;
								// The list view is cleared and hidden while rows arrive, so added
								// rows do not redraw it each time; ProgressChanged still adds the
								// rows meanwhile.
								this.ListView1.Items.Clear();
								this.ListView1.SuspendLayout();
								this.ListView1.Enabled = false;
								this.ListView1.Visible = false;
								this.btnChancelOID.Visible = true;
								this.BackgroundWorker2.RunWorkerAsync();
								// Pumping messages lets BackgroundWorker2_ProgressChanged add rows
								// and lets btnChancelOID take clicks until the walk ends.
								while (this.BackgroundWorker2.IsBusy)
								{
									Application.DoEvents();
								}
								// Stripes the rows: stripe alternates between 1 and 0, so rows 0,
								// 2 and 4 get the green shade and rows 1, 3 and 5 the yellow one.
								int stripe = 0;
								for (int i = 0; i <= this.ListView1.Items.Count - 1; i++)
								{
									stripe++;
									if (stripe == 1)
									{
										this.ListView1.Items[i].BackColor = Color.FromArgb(200, 255, 200);
									}
									else
									{
										this.ListView1.Items[i].BackColor = Color.FromArgb(255, 255, 200);
										stripe = 0;
									}
								}
								this.ListView1.ResumeLayout();
								this.ListView1.Enabled = true;
								this.ListView1.Visible = true;
								this.btnChancelOID.Visible = false;
							}
						}
					}
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Runs on the worker thread and reads the community box there; the Glob fields were set
		/// before RunWorkerAsync.
		/// </summary>
		private void BackgroundWorker2_DoWork(object sender, DoWorkEventArgs e)
		{
			string text = this.txtbcommunity.Text;
			this.GetNext(this.GlobHost, this.GlobPort, this.GlobStartOID, text);
		}

		/// <summary>
		/// Turns each "name\ttype\tvalue" line from GetNext into a ListView row, with the name as
		/// the item text and the type and value as sub-items. It then shows the row count and host
		/// in the title.
		/// </summary>
		private void BackgroundWorker2_ProgressChanged(object sender, ProgressChangedEventArgs e)
		{
			string text = "";
			text = Conversions.ToString(e.UserState);
			if (text != null && text.Length > 0)
			{
				string[] fields = Strings.Split(text, "\t", -1, CompareMethod.Binary);
				if (fields.Length > 0)
				{
					ListViewItem listViewItem = this.ListView1.Items.Add(fields[0], 0);
					listViewItem.SubItems.Add(fields[1]);
					listViewItem.SubItems.Add(fields[2]);
				}
				this.Text = GlobalFile.Language.GetString("*frm_SNMP_Browser") + " " + Conversions.ToString(this.ListView1.Items.Count) + " Items for " + this.GlobHost;
			}
		}

		private void BackgroundWorker2_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
		{
		}

		/// <summary>
		/// Closing is refused while either worker is busy, but the window state is saved on every
		/// attempt, whether the close goes ahead or not.
		/// </summary>
		private void frm_SNMP_Browser_FormClosing(object sender, FormClosingEventArgs e)
		{
			if (this.BackgroundWorker1.IsBusy)
			{
				e.Cancel = true;
			}
			if (this.BackgroundWorker2.IsBusy)
			{
				e.Cancel = true;
			}
			GlobalFile.SaveFormState(this, "");
		}

		/// <summary>
		/// Localises the form title and the texts of the top-level controls and their direct
		/// children, using each designer text as the lookup key; controls nested deeper are not
		/// visited. It then restores the saved form state and adds the OID, Type and Value columns
		/// at 200, 100 and 500 pixels wide.
		/// </summary>
		private void frm_SNMP_Browser_Load(object sender, EventArgs e)
		{
			this.Text = GlobalFile.Language.GetString(this.Text);
			checked
			{
				IEnumerator enumerator = null;
				try
				{
					enumerator = this.Controls.GetEnumerator();
					while (enumerator.MoveNext())
					{
						Control control = (Control)enumerator.Current;
						control.Text = GlobalFile.Language.GetString(control.Text);
						IEnumerator enumerator2 = null;
						try
						{
							enumerator2 = control.Controls.GetEnumerator();
							while (enumerator2.MoveNext())
							{
								Control control2 = (Control)enumerator2.Current;
								control2.Text = GlobalFile.Language.GetString(control2.Text);
							}
						}
						finally
						{
							if (enumerator2 is IDisposable)
							{
								(enumerator2 as IDisposable).Dispose();
							}
						}
					}
				}
				finally
				{
					if (enumerator is IDisposable)
					{
						(enumerator as IDisposable).Dispose();
					}
				}
				GlobalFile.LoadFormState(this, "");
				ColumnHeader[] headers = new ColumnHeader[]
				{
					new ColumnHeader(),
					new ColumnHeader(),
					new ColumnHeader()
				};
				headers[0].Text = GlobalFile.Language.GetString("*frm_SNMP_Browser_OID");
				headers[0].Width = 200;
				headers[1].Text = GlobalFile.Language.GetString("*frm_SNMP_Browser_Type");
				headers[1].Width = 100;
				headers[2].Text = GlobalFile.Language.GetString("*frm_SNMP_Browser_Value");
				headers[2].Width = 500;
				this.ListView1.Columns.AddRange(headers);
			}
		}

		/// <summary>
		/// On a mouse press, builds one drag line per selected row and starts a copy drag of that
		/// text. With MultiSelect off this is at most one line. No drag starts when nothing is
		/// selected or the list shows checkboxes. Each line is "VDF_INSERT;SNMP;" + OID + MyComment
		/// + ";" + KanalNr + ";" + type + ";" + length + ";0;" followed by a carriage return.
		/// </summary>
		private void ListView1_MouseDown(object sender, MouseEventArgs e)
		{
			if (this.ListView1.CheckBoxes)
			{
				return;
			}
			string text = "";
			checked
			{
				ListView.SelectedIndexCollection selectedIndices = this.ListView1.SelectedIndices;
				for (int index = 0; index <= selectedIndices.Count - 1; index++)
				{
					ListViewItem listViewItem = this.ListView1.Items[selectedIndices[index]];
					text += "VDF_INSERT;";
					text += "SNMP;";
					text += listViewItem.SubItems[0].Text;
					text = string.Concat(new string[]
					{
						text,
						this.MyComment,
						";",
						Conversions.ToString(this.KanalNr),
						";",
						listViewItem.SubItems[1].Text,
						";"
					});
					string typeName = listViewItem.SubItems[1].Text.ToUpper();
					int length;
					if (Operators.CompareString(typeName, "OCTETSTRING", false) == 0 || Operators.CompareString(typeName, "OBJECTID", false) == 0 || Operators.CompareString(typeName, "IPADDRESS", false) == 0)
					{
						if (listViewItem.SubItems[2].Text != null && listViewItem.SubItems[2].Text.Length > 0)
						{
							length = listViewItem.SubItems[2].Text.Length;
							length = length / 2 + 1;
						}
						else
						{
							length = 1;
						}
						text = text + Conversions.ToString(length) + ";";
					}
					else
					{
						text += "2;";
					}
					text = text + "0;" + "\r";
				}
				if (text.Length > 0)
				{
					this.ListView1.DoDragDrop(text, DragDropEffects.Copy);
				}
			}
		}

		/// <summary>
		/// Only raises the flag; the scan loop in btnRefresh_Click reads it after the current probe
		/// finishes.
		/// </summary>
		private void btnChancelIP_Click(object sender, EventArgs e)
		{
			this.ChancelIP = true;
		}

		/// <summary>
		/// Requests cancellation, which GetNext notices after its next reported entry; the button
		/// is hidden at once.
		/// </summary>
		private void btnChancelOID_Click(object sender, EventArgs e)
		{
			if (this.BackgroundWorker2.IsBusy)
			{
				this.BackgroundWorker2.CancelAsync();
				this.btnChancelOID.Visible = false;
			}
		}

		/// <summary>
		/// Closes the form; FormClosing refuses this while a worker is busy.
		/// </summary>
		private void btnOK_Click(object sender, EventArgs e)
		{
			base.Close();
		}

		/// <summary>
		/// One-shot: disabling the timer first keeps the scan from starting again on later ticks,
		/// including ticks processed by the scan's own DoEvents loop.
		/// </summary>
		private void Timer1_Tick(object sender, EventArgs e)
		{
			this.Timer1.Enabled = false;
			this.btnRefresh_Click(null, null);
		}

		/// <summary>
		/// Disposes the designer container, which owns Timer1, before the base form cleans up.
		/// </summary>
		[DebuggerNonUserCode()]
		protected override void Dispose(bool disposing)
		{
			try
			{
				if (disposing && this.components != null)
				{
					this.components.Dispose();
				}
			}
			finally
			{
				base.Dispose(disposing);
			}
		}
		
		[DebuggerStepThrough()]
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			checked
			{
				ComponentResourceManager componentResourceManager = new ComponentResourceManager(typeof(frm_SNMP_Browser));
				this.btnOK = new Button();
				this.btnChancelIP = new Button();
				this.ListView1 = new ListView();
				this.GroupBox1 = new GroupBox();
				this.IP_Start_4 = new TextBox();
				this.IP_Start_3 = new TextBox();
				this.IP_Start_2 = new TextBox();
				this.IP_Start_1 = new TextBox();
				this.GroupBox2 = new GroupBox();
				this.IP_End_4 = new TextBox();
				this.IP_End_3 = new TextBox();
				this.IP_End_2 = new TextBox();
				this.IP_End_1 = new TextBox();
				this.GroupBox3 = new GroupBox();
				this.NamedAddress = new TextBox();
				this.btnRefresh = new Button();
				this.GroupBox4 = new GroupBox();
				this.Port = new TextBox();
				this.ListBox1 = new ListBox();
				this.Label1 = new Label();
				this.GroupBox5 = new GroupBox();
				this.StartOID = new TextBox();
				this.BackgroundWorker1 = new BackgroundWorker();
				this.BackgroundWorker2 = new BackgroundWorker();
				this.btnChancelOID = new Button();
				this.Timer1 = new Timer(this.components);
				this.GroupBox6 = new GroupBox();
				this.txtbcommunity = new TextBox();
				this.GroupBox1.SuspendLayout();
				this.GroupBox2.SuspendLayout();
				this.GroupBox3.SuspendLayout();
				this.GroupBox4.SuspendLayout();
				this.GroupBox5.SuspendLayout();
				this.GroupBox6.SuspendLayout();
				base.SuspendLayout();
				this.btnOK.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
				this.btnOK.DialogResult = DialogResult.OK;
				this.btnOK.Image=ValvoTra.My.Resources.Resources.btnOK_24;
				this.btnOK.Location = new Point(890, 473);
				this.btnOK.Name = "btnOK";
				this.btnOK.Size = new Size(125, 30);
				this.btnOK.TabIndex = 27;
				this.btnOK.Text = "*btnOK";
				this.btnOK.TextAlign = ContentAlignment.MiddleRight;
				this.btnOK.TextImageRelation = TextImageRelation.ImageBeforeText;
				this.btnOK.UseVisualStyleBackColor = true;
				this.btnChancelIP.Image = ValvoTra.My.Resources.Resources.btnCancel_24;
				this.btnChancelIP.Location = new Point(187, 424);
				this.btnChancelIP.Name = "btnChancelIP";
				this.btnChancelIP.Size = new Size(139, 30);
				this.btnChancelIP.TabIndex = 26;
				this.btnChancelIP.Text = "*btnCancel";
				this.btnChancelIP.TextAlign = ContentAlignment.MiddleRight;
				this.btnChancelIP.TextImageRelation = TextImageRelation.ImageBeforeText;
				this.btnChancelIP.UseVisualStyleBackColor = true;
				this.btnChancelIP.Visible = false;
				this.ListView1.Activation = ItemActivation.OneClick;
				this.ListView1.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
				this.ListView1.AutoArrange = false;
				this.ListView1.BorderStyle = BorderStyle.FixedSingle;
				this.ListView1.Font = new Font("Microsoft Sans Serif", 12f, FontStyle.Regular, GraphicsUnit.Point, 0);
				this.ListView1.FullRowSelect = true;
				this.ListView1.Location = new Point(332, 12);
				this.ListView1.MultiSelect = false;
				this.ListView1.Name = "ListView1";
				this.ListView1.RightToLeftLayout = true;
				this.ListView1.ShowGroups = false;
				this.ListView1.Size = new Size(683, 448);
				this.ListView1.TabIndex = 29;
				this.ListView1.UseCompatibleStateImageBehavior = false;
				this.ListView1.View = View.Details;
				this.GroupBox1.Controls.Add(this.IP_Start_4);
				this.GroupBox1.Controls.Add(this.IP_Start_3);
				this.GroupBox1.Controls.Add(this.IP_Start_2);
				this.GroupBox1.Controls.Add(this.IP_Start_1);
				this.GroupBox1.Location = new Point(14, 306);
				this.GroupBox1.Name = "GroupBox1";
				this.GroupBox1.Size = new Size(139, 49);
				this.GroupBox1.TabIndex = 31;
				this.GroupBox1.TabStop = false;
				this.GroupBox1.Text = "*IP_Start";
				this.IP_Start_4.Location = new Point(102, 19);
				this.IP_Start_4.Name = "IP_Start_4";
				this.IP_Start_4.Size = new Size(26, 20);
				this.IP_Start_4.TabIndex = 3;
				this.IP_Start_4.Text = "1";
				this.IP_Start_4.TextAlign = HorizontalAlignment.Right;
				this.IP_Start_3.Location = new Point(70, 19);
				this.IP_Start_3.Name = "IP_Start_3";
				this.IP_Start_3.Size = new Size(26, 20);
				this.IP_Start_3.TabIndex = 2;
				this.IP_Start_3.Text = "0";
				this.IP_Start_3.TextAlign = HorizontalAlignment.Right;
				this.IP_Start_2.Location = new Point(38, 19);
				this.IP_Start_2.Name = "IP_Start_2";
				this.IP_Start_2.Size = new Size(26, 20);
				this.IP_Start_2.TabIndex = 1;
				this.IP_Start_2.Text = "172";
				this.IP_Start_2.TextAlign = HorizontalAlignment.Right;
				this.IP_Start_1.Location = new Point(6, 19);
				this.IP_Start_1.Name = "IP_Start_1";
				this.IP_Start_1.Size = new Size(26, 20);
				this.IP_Start_1.TabIndex = 0;
				this.IP_Start_1.Text = "172";
				this.IP_Start_1.TextAlign = HorizontalAlignment.Right;
				this.GroupBox2.Controls.Add(this.IP_End_4);
				this.GroupBox2.Controls.Add(this.IP_End_3);
				this.GroupBox2.Controls.Add(this.IP_End_2);
				this.GroupBox2.Controls.Add(this.IP_End_1);
				this.GroupBox2.Location = new Point(14, 361);
				this.GroupBox2.Name = "GroupBox2";
				this.GroupBox2.Size = new Size(139, 49);
				this.GroupBox2.TabIndex = 32;
				this.GroupBox2.TabStop = false;
				this.GroupBox2.Text = "*IP_End";
				this.IP_End_4.Location = new Point(102, 19);
				this.IP_End_4.Name = "IP_End_4";
				this.IP_End_4.Size = new Size(26, 20);
				this.IP_End_4.TabIndex = 3;
				this.IP_End_4.Text = "30";
				this.IP_End_4.TextAlign = HorizontalAlignment.Right;
				this.IP_End_3.Location = new Point(70, 19);
				this.IP_End_3.Name = "IP_End_3";
				this.IP_End_3.Size = new Size(26, 20);
				this.IP_End_3.TabIndex = 2;
				this.IP_End_3.Text = "0";
				this.IP_End_3.TextAlign = HorizontalAlignment.Right;
				this.IP_End_2.Location = new Point(38, 19);
				this.IP_End_2.Name = "IP_End_2";
				this.IP_End_2.Size = new Size(26, 20);
				this.IP_End_2.TabIndex = 1;
				this.IP_End_2.Text = "172";
				this.IP_End_2.TextAlign = HorizontalAlignment.Right;
				this.IP_End_1.Location = new Point(6, 19);
				this.IP_End_1.Name = "IP_End_1";
				this.IP_End_1.Size = new Size(26, 20);
				this.IP_End_1.TabIndex = 0;
				this.IP_End_1.Text = "172";
				this.IP_End_1.TextAlign = HorizontalAlignment.Right;
				this.GroupBox3.Controls.Add(this.NamedAddress);
				this.GroupBox3.Location = new Point(14, 419);
				this.GroupBox3.Name = "GroupBox3";
				this.GroupBox3.Size = new Size(139, 41);
				this.GroupBox3.TabIndex = 33;
				this.GroupBox3.TabStop = false;
				this.GroupBox3.Text = "*Named_Adress";
				this.NamedAddress.Location = new Point(7, 16);
				this.NamedAddress.Name = "NamedAddress";
				this.NamedAddress.Size = new Size(132, 20);
				this.NamedAddress.TabIndex = 0;
				this.btnRefresh.Image=ValvoTra.My.Resources.Resources._16x16_Refresh;
				this.btnRefresh.Location = new Point(187, 424);
				this.btnRefresh.Name = "btnRefresh";
				this.btnRefresh.Size = new Size(139, 30);
				this.btnRefresh.TabIndex = 34;
				this.btnRefresh.Text = "*btnBACnetRefresh";
				this.btnRefresh.TextAlign = ContentAlignment.MiddleRight;
				this.btnRefresh.TextImageRelation = TextImageRelation.ImageBeforeText;
				this.btnRefresh.UseVisualStyleBackColor = true;
				this.GroupBox4.Controls.Add(this.Port);
				this.GroupBox4.Location = new Point(14, 466);
				this.GroupBox4.Name = "GroupBox4";
				this.GroupBox4.Size = new Size(139, 41);
				this.GroupBox4.TabIndex = 36;
				this.GroupBox4.TabStop = false;
				this.GroupBox4.Text = "Port";
				this.Port.Location = new Point(7, 16);
				this.Port.Name = "Port";
				this.Port.Size = new Size(132, 20);
				this.Port.TabIndex = 0;
				this.Port.Text = "161";
				this.ListBox1.Font = new Font("Microsoft Sans Serif", 12f, FontStyle.Regular, GraphicsUnit.Point, 0);
				this.ListBox1.FormattingEnabled = true;
				this.ListBox1.ItemHeight = 20;
				this.ListBox1.Location = new Point(14, 13);
				this.ListBox1.Name = "ListBox1";
				this.ListBox1.ScrollAlwaysVisible = true;
				this.ListBox1.Size = new Size(312, 264);
				this.ListBox1.TabIndex = 37;
				this.Label1.AutoSize = true;
				this.Label1.Location = new Point(191, 405);
				this.Label1.Name = "Label1";
				this.Label1.Size = new Size(39, 13);
				this.Label1.TabIndex = 38;
				this.Label1.Text = "Label1";
				this.GroupBox5.Controls.Add(this.StartOID);
				this.GroupBox5.Location = new Point(187, 314);
				this.GroupBox5.Name = "GroupBox5";
				this.GroupBox5.Size = new Size(139, 41);
				this.GroupBox5.TabIndex = 39;
				this.GroupBox5.TabStop = false;
				this.GroupBox5.Text = "*Start_OID";
				this.StartOID.Location = new Point(7, 16);
				this.StartOID.Name = "StartOID";
				this.StartOID.Size = new Size(132, 20);
				this.StartOID.TabIndex = 0;
				this.StartOID.Text = "1";
				this.btnChancelOID.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
				this.btnChancelOID.Image = ValvoTra.My.Resources.Resources.btnCancel_24;
				this.btnChancelOID.Location = new Point(745, 473);
				this.btnChancelOID.Name = "btnChancelOID";
				this.btnChancelOID.Size = new Size(139, 30);
				this.btnChancelOID.TabIndex = 40;
				this.btnChancelOID.Text = "*btnCancel";
				this.btnChancelOID.TextAlign = ContentAlignment.MiddleRight;
				this.btnChancelOID.TextImageRelation = TextImageRelation.ImageBeforeText;
				this.btnChancelOID.UseVisualStyleBackColor = true;
				this.btnChancelOID.Visible = false;
				this.Timer1.Enabled = true;
				this.Timer1.Interval = 250;
				this.GroupBox6.Controls.Add(this.txtbcommunity);
				this.GroupBox6.Location = new Point(187, 361);
				this.GroupBox6.Name = "GroupBox6";
				this.GroupBox6.Size = new Size(139, 41);
				this.GroupBox6.TabIndex = 41;
				this.GroupBox6.TabStop = false;
				this.GroupBox6.Text = "*SNMP_Community";
				this.txtbcommunity.Location = new Point(7, 16);
				this.txtbcommunity.Name = "txtbcommunity";
				this.txtbcommunity.Size = new Size(132, 20);
				this.txtbcommunity.TabIndex = 0;
				this.txtbcommunity.Text = "public";
				base.AutoScaleDimensions = new SizeF(6f, 13f);
				base.AutoScaleMode = AutoScaleMode.Font;
				base.ClientSize = new Size(1027, 515);
				base.Controls.Add(this.GroupBox6);
				base.Controls.Add(this.btnChancelOID);
				base.Controls.Add(this.GroupBox5);
				base.Controls.Add(this.Label1);
				base.Controls.Add(this.ListBox1);
				base.Controls.Add(this.GroupBox4);
				base.Controls.Add(this.btnRefresh);
				base.Controls.Add(this.GroupBox3);
				base.Controls.Add(this.GroupBox2);
				base.Controls.Add(this.GroupBox1);
				base.Controls.Add(this.ListView1);
				base.Controls.Add(this.btnOK);
				base.Controls.Add(this.btnChancelIP);
				base.Icon = (Icon)componentResourceManager.GetObject("$this.Icon");
				base.Name = "frm_SNMP_Browser";
				this.Text = "*frm_SNMP_Browser";
				this.GroupBox1.ResumeLayout(false);
				this.GroupBox1.PerformLayout();
				this.GroupBox2.ResumeLayout(false);
				this.GroupBox2.PerformLayout();
				this.GroupBox3.ResumeLayout(false);
				this.GroupBox3.PerformLayout();
				this.GroupBox4.ResumeLayout(false);
				this.GroupBox4.PerformLayout();
				this.GroupBox5.ResumeLayout(false);
				this.GroupBox5.PerformLayout();
				this.GroupBox6.ResumeLayout(false);
				this.GroupBox6.PerformLayout();
				base.ResumeLayout(false);
				base.PerformLayout();
			}
		}
		/// <summary>
		/// Holds components such as Timer1 so Dispose can release them.
		/// </summary>
		private IContainer components;

		private Button _btnOK;

		private Button _btnChancelIP;

		private ListView _ListView1;

		private TextBox _IP_Start_4;

		private TextBox _IP_Start_3;

		private TextBox _IP_Start_2;

		private TextBox _IP_Start_1;

		private Button _btnRefresh;

		private ListBox _ListBox1;

		private BackgroundWorker _BackgroundWorker1;

		private BackgroundWorker _BackgroundWorker2;

		private Button _btnChancelOID;

		private Timer _Timer1;

		/// <summary>
		/// Backs KanalNr.
		/// </summary>
		private int m_Kanalnr;

		private string Trennzeichen;

		private string MyComment;

		/// <summary>
		/// Cached instance returned by getInstance.
		/// </summary>
		private static frm_SNMP_Browser CurrentInstance;

		/// <summary>
		/// Address passed from the scan loop to BackgroundWorker1_DoWork.
		/// </summary>
		private string globSIP;

		/// <summary>
		/// Host of the selected server. Together with GlobPort and GlobStartOID it is set before
		/// each walk and read by BackgroundWorker2_DoWork and the title update.
		/// </summary>
		private string GlobHost;

		private int GlobPort;

		private string GlobStartOID;

		/// <summary>
		/// Set by btnChancelIP_Click, cleared at each scan start, and checked between probes.
		/// </summary>
		private bool ChancelIP;


	}

	
}
