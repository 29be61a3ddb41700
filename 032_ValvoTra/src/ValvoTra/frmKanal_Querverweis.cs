/*
 * Builds a read-only tree that shows which VDF table entries are coupled to each communication
 * channel, and lets the user jump from an entry to the VDF editor. On Load the form translates its
 * texts, restores its saved state and calls FillTreeview. FillTreeview refreshes
 * GlobalFile.Online_Entrys and then walks GlobalFile.glbProject: it builds one node per used
 * channel (or only channel KanalNR), station nodes for some channel types, and leaf nodes from
 * AddNodeVDF. Channel and station nodes carry an ObjectTag, while VDF leaves carry a
 * "group/position" string. The double-click handler parses that string to open frmVDFGruppe at
 * that address.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Runtime.CompilerServices;
using System.Text;
using System.Windows.Forms;
namespace ValvoTra
{
	/// <summary>
	/// The constructor taking a channel number limits the tree to that 1-based channel. The
	/// parameterless one leaves KanalNR at 0, which Load turns into the all-channels mode.
	/// </summary>
	[DesignerGenerated()]
	public class frmKanal_Querverweis : Form
	{
		//Form overrides dispose to clean up the component list.
		[DebuggerNonUserCode()]
		protected override void Dispose(bool disposing)
		{
			try
			{
				if (disposing && components != null)
				{
					components.Dispose();
				}
			}
			finally
			{
				// Runs in finally so the Form's own cleanup still happens even if disposing the
				// component container throws.
				base.Dispose(disposing);
			}
		}

		//Required by the Windows Form Designer
		private System.ComponentModel.IContainer components;
		/// <summary>
		/// A 1-based channel number, where 0 means all channels. The single-channel branch of
		/// FillTreeview reads this field rather than its parameter, so it must already hold the
		/// wanted channel before that branch runs.
		/// </summary>
		public int KanalNR;
		/// <summary>
		/// Back color given to every channel and station node. The other colors are assigned in
		/// both constructors.
		/// </summary>
		private Color Color_Markable;
		private Color Color_Marked;
		private Color Color_selectedMarked;
		private Color Color_selected;
		private Color Color_used;
		private Color Color_Signalused;
		private Color Color_FB_Deactivated;

		//NOTE: The following procedure is required by the Windows Form Designer
		//It can be modified using the Windows Form Designer.  
		//Do not modify it using the code editor.
		[DebuggerStepThrough()]
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmKanal_Querverweis));
			this.btnClose = new System.Windows.Forms.Button();
			this.TreeView2 = new System.Windows.Forms.TreeView();
			this.ImageList1 = new System.Windows.Forms.ImageList(this.components);
			this.SuspendLayout();
			//btnClose
			//
			this.btnClose.Anchor = (System.Windows.Forms.AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
			this.btnClose.Location = new System.Drawing.Point(579, 475);
			this.btnClose.Name = "btnClose";
			this.btnClose.Size = new System.Drawing.Size(117, 28);
			this.btnClose.TabIndex = 24;
			this.btnClose.Text = "*btnClose";
			this.btnClose.UseVisualStyleBackColor = true;
			//
			//TreeView2
			//
			this.TreeView2.AllowDrop = true;
			this.TreeView2.Anchor = (System.Windows.Forms.AnchorStyles)(AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
			this.TreeView2.Cursor = System.Windows.Forms.Cursors.Arrow;
			this.TreeView2.FullRowSelect = true;
			this.TreeView2.LabelEdit = true;
			this.TreeView2.Location = new System.Drawing.Point(12, 12);
			this.TreeView2.Name = "TreeView2";
			this.TreeView2.ShowNodeToolTips = true;
			this.TreeView2.Size = new System.Drawing.Size(684, 457);
			this.TreeView2.TabIndex = 25;
			//
			//ImageList1
			//
			this.ImageList1.ImageStream = (System.Windows.Forms.ImageListStreamer)resources.GetObject("ImageList1.ImageStream");
			// The .resx with the list's images is missing: blank placeholders stand for its 25 images.
			for (int i = 0; i < 25; i++) this.ImageList1.Images.Add(new System.Drawing.Bitmap(16, 16));
			this.ImageList1.TransparentColor = System.Drawing.Color.Transparent;
			this.ImageList1.Images.SetKeyName(0, "Struktur.png");
			this.ImageList1.Images.SetKeyName(1, "Prozessbild.png");
			this.ImageList1.Images.SetKeyName(2, "Container.png");
			this.ImageList1.Images.SetKeyName(3, "Melde.png");
			this.ImageList1.Images.SetKeyName(4, "Rezeptur.png");
			this.ImageList1.Images.SetKeyName(5, "Protokoll.png");
			this.ImageList1.Images.SetKeyName(6, "Funkitionsbausteine.png");
			this.ImageList1.Images.SetKeyName(7, "Basic.png");
			this.ImageList1.Images.SetKeyName(8, "Web.png");
			this.ImageList1.Images.SetKeyName(9, "Einstellungen.png");
			this.ImageList1.Images.SetKeyName(10, "VKK.png");
			this.ImageList1.Images.SetKeyName(11, "Datenbank.png");
			this.ImageList1.Images.SetKeyName(12, "VDF.png");
			this.ImageList1.Images.SetKeyName(13, "Projekt.png");
			this.ImageList1.Images.SetKeyName(14, "lnk_Prozessbild.png");
			this.ImageList1.Images.SetKeyName(15, "lnk_Container.png");
			this.ImageList1.Images.SetKeyName(16, "lnk_Basic.png");
			this.ImageList1.Images.SetKeyName(17, "lnk_Funktionsbausteine.png");
			this.ImageList1.Images.SetKeyName(18, "lnk_Protokoll.png");
			this.ImageList1.Images.SetKeyName(19, "lnk_Melde.png");
			this.ImageList1.Images.SetKeyName(20, "lnk_Rezeptur.png");
			this.ImageList1.Images.SetKeyName(21, "lnk_VKK.png");
			this.ImageList1.Images.SetKeyName(22, "lnk_Datenbank.png");
			this.ImageList1.Images.SetKeyName(23, "lnk_Web.png");
			this.ImageList1.Images.SetKeyName(24, "lnk_VDF.png");
			//
			//frmKanal_Querverweis
			//
			this.AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(708, 515);
			this.Controls.Add(this.TreeView2);
			this.Controls.Add(this.btnClose);
			this.Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
			this.Name = "frmKanal_Querverweis";
			this.Text = "*Communication_Channel_Query";
			this.ResumeLayout(false);
		}

		/// <summary>
		/// Each control sits behind a property whose setter moves the event handler from the old
		/// instance to the new one. Assigning the control in InitializeComponent therefore also
		/// wires its event.
		/// </summary>
		[AccessedThroughProperty("btnClose")]
		private Button _btnClose;

		internal virtual Button btnClose
		{
			get
			{
				return _btnClose;
			}
			// Synchronized locks the form instance while the handler is swapped.
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				// The handler is detached before it is reattached, so assigning the same or a new
				// button never leaves btnClose_Click subscribed twice.
				EventHandler val = btnClose_Click;
				if (_btnClose != null)
				{
					_btnClose.Click -= val;
				}
				_btnClose = value;
				if (_btnClose != null)
				{
					_btnClose.Click += val;
				}
			}
		}

		[AccessedThroughProperty("TreeView2")]
		private TreeView _TreeView2;

		internal virtual TreeView TreeView2
		{
			get
			{
				return _TreeView2;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				// Only NodeMouseDoubleClick is hooked. Although the designer enables AllowDrop and
				// LabelEdit, no drag or edit handlers are attached here.
				TreeNodeMouseClickEventHandler val = TreeView2_NodeMouseDoubleClick;
				if (_TreeView2 != null)
				{
					_TreeView2.NodeMouseDoubleClick -= val;
				}
				_TreeView2 = value;
				if (_TreeView2 != null)
				{
					_TreeView2.NodeMouseDoubleClick += val;
				}
			}
		}

		[AccessedThroughProperty("ImageList1")]
		private ImageList _ImageList1;

		internal virtual ImageList ImageList1
		{
			get
			{
				return _ImageList1;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				// The image list has no events, so its setter only stores the value.
				_ImageList1 = value;
			}
		}

		private void btnClose_Click(System.Object sender, System.EventArgs e)
		{
			// Close raises FormClosing, which saves the window state.
			this.Close();
		}

		private void frmKanal_Querverweis_FormClosing(System.Object sender, System.Windows.Forms.FormClosingEventArgs e)
		{
			// Pairs with LoadFormState in Load, which uses the same empty key.
			GlobalFile.SaveFormState(this, "");
		}

		private void frmKanal_Querverweis_HelpRequested(object sender, HelpEventArgs hlpevent)
		{
			// F1 opens this form's help topic by its fixed number.
			GlobalFile.CallHelp(this, 20675);
		}

		private void frmKanal_Querverweis_Load(System.Object eventSender, System.EventArgs eventArgs)
		{
			try
			{
				// Designer texts such as "*btnClose" act as lookup keys, and GetString swaps each
				// one for the translated text.
				Text = GlobalFile.Language.GetString(Text);

				// Translate Controls
				foreach (Control ctrl in this.Controls)
				{
					ctrl.Text = GlobalFile.Language.GetString(ctrl.Text);
					// Only direct children and their direct children are translated. Deeper
					// nesting would keep its key text.
					foreach (Control subctrl in ctrl.Controls)
						subctrl.Text = GlobalFile.Language.GetString(subctrl.Text);
				}

				// Must be set before FillTreeview, so that the ImageIndex values 10 and 12 on new
				// nodes resolve to images.
				TreeView2.ImageList = ImageList1;
				GlobalFile.LoadFormState(this, "");



				this.Cursor = Cursors.WaitCursor;


				// KanalNR 0 maps to -1, the all-channels mode of FillTreeview.
				if (KanalNR == 0)
					FillTreeview(-1);
				else
					FillTreeview(KanalNR);

				this.Cursor = Cursors.Default;

			}
			catch (Exception excep)
			{
				// Any exception from loading or filling is recorded in the VB error state, cleared
				// again and not shown.
				ProjectData.SetProjectError(excep);
				Exception ex = excep;
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Scans the full 256×256 VDF table for entries whose Kopplung equals the 1-based channel
		/// number. It adds one leaf under MasterNode for each match. Stationsnummer -1 accepts
		/// every station; any other value must equal the entry's StationsNR, so the default channel
		/// case, which passes 0, lists only entries with StationsNR 0.
		/// </summary>
		private void AddNodeVDF(TreeNode MasterNode, int Kopplung, int Stationsnummer)
		{
			try
			{
				for (int i = 0; i <= 255; i++)
				{
					for (int j = 0; j <= 255; j++)
					{
						// A Kopplung of 0 or less means the entry belongs to no channel, so it
						// never matches.
						if (GlobalFile.glbProject.VDF[i, j].Kopplung > 0 && GlobalFile.glbProject.VDF[i, j].Kopplung == Kopplung)
						{
							bool ok = false;
							if (Stationsnummer == -1)
								ok = true;
							else if (Stationsnummer == GlobalFile.glbProject.VDF[i, j].StationsNR)
								ok = true;

							if (ok)
							{
								// For example, i = 3 and j = 17 give "003/017", and the label then
								// starts "[003/017] " followed by the trimmed GlobalName.
								string Postext = Strings.Format(i, "000") + "/" + Strings.Format(j, "000");
								string ZName = "[" + Postext + "]";
								ZName = ZName + " " + GlobalFile.glbProject.VDF[i, j].GlobalName.Trim();

								// Each list item has the form "label#value" or "label#from-to".
								// The entry's DatenBereich number picks the first matching item,
								// whose label is appended.
								ArrayList DatenbereichListe = GlobalFile.GetDatenbereichListe(GlobalFile.glbProject.VDF[i, j]);
								int Datenbereich = GlobalFile.glbProject.VDF[i, j].DatenBereich;

								// Datenbereich Wert anhängen 
								if (DatenbereichListe != null && DatenbereichListe.Count > 0)
								{
									string[] Data;
                        var loopTo1 = DatenbereichListe.Count - 1;
									for (int count = 0; count <= loopTo1; count++)
									{
										// Items that do not split into exactly two parts on "#"
										// are skipped.
										Data = DatenbereichListe[count].ToString().Split(new string[] { "#" }, StringSplitOptions.None);
										if (Data.Length == 2)
										{
											//BereichsVariable
											if (Strings.InStr(1, Data[1], "-", CompareMethod.Binary) > 0)
											{
												var Data2 = Data[1].Split(new string[] { "-" }, StringSplitOptions.None);
												if (Data2.Length == 2)
												{
													// For example, the item "Bits#5-9" with DatenBereich
													// 7 appends ", Bits 7". A non-numeric bound makes
													// ToInteger throw, and the outer catch then ends the
													// scan for this MasterNode, keeping the leaves added
													// so far.
													int Data_Von = Conversions.ToInteger(Data2[0].Trim());
													int Data_bis = Conversions.ToInteger(Data2[1].Trim());

													//Überprüfung anhand der DatenbereichInformationen
													if (Datenbereich >= Data_Von && Datenbereich <= Data_bis)
													{
														ZName = ZName + ", " + Data[0] + " " + Datenbereich;
														break;
													}
												}
											}
											else //einzelVariable
											{
												// A single-value item is matched by a suffix test on
												// the text after "#", and only the label is
												// appended.
												if (Data[1].EndsWith(Datenbereich.ToString()))
												{
													ZName = ZName + ", " + Data[0];
													break;
												}
											}
										}
									}
								}
								else
								{
									// Without a list the raw DatenBereich number is shown.
									ZName = ZName + ", " + Datenbereich;
								}

								// Anz shows Anzahl + 1, so a stored Anzahl of 3 reads "Anz=4".
								ZName = ZName + ", Off=" + GlobalFile.glbProject.VDF[i, j].Offset + ", Anz=" + (GlobalFile.glbProject.VDF[i, j].Anzahl + 1);
								TreeNode MyNode = new TreeNode(ZName);

								// The plain "iii/jjj" string here is what
								// TreeView2_NodeMouseDoubleClick parses. Nodes from CreateNode
								// carry an ObjectTag instead.
								MyNode.Tag = Postext;
								// Index 12 is the "VDF.png" slot in ImageList1.
								MyNode.SelectedImageIndex = 12;
								MyNode.ImageIndex = 12;
								MyNode.BackColor = this.BackColor;
								MyNode.Name = this.Name;
								MasterNode.Nodes.Add(MyNode);

								//Hinzufügen übergehen.
								if (Conversions.ToInteger(GlobalFile.glbProject.VDF[i, j].VariablenTyp) != 8 && GlobalFile.glbProject.VDF[i, j].Anzahl > 0)
								{
									j += GlobalFile.glbProject.VDF[i, j].Anzahl;
								}
							}
						}
					}
				}
			}
			catch (Exception excep)
			{
				ProjectData.SetProjectError(excep);
				Exception ex = excep;
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Builds a node whose Tag is an ObjectTag, with icon, back color and Name taken from the
		/// arguments. The Name doubles as the key that Nodes.Find searches. The tag always records
		/// Moveable and Dropable as false and SignalUsed as 0.
		/// </summary>
		private TreeNode CreateNode(string Bezeichnung, int Typ, int Icon, string Name, bool Moveable, Color Backcolor, int Number, bool locked, bool Droppable = false, bool Used = false)
		{
			try
			{
				TreeNode MyNode = new TreeNode(Bezeichnung);
				var MyTag = new ObjectTag();
				MyTag.Typ = Typ; //Eigenschaften des Knotens: Kann er bewegt werden? Ist es ein ProjektWurzelknoten ....
				MyTag.Icon = Icon;
				MyTag.Name = Name;
				MyTag.Moveable = false;
				MyTag.Number = Number;
				MyTag.Locked = locked;
				MyTag.Dropable = false;
				// Used receives the caller's "found" flag, which is set when a node with the same
				// key already exists in the tree.
				MyTag.Used = Used;
				MyTag.SignalUsed = 0;

				MyNode.Tag = MyTag;
				MyNode.SelectedImageIndex = Icon;
				MyNode.ImageIndex = Icon;
				MyNode.BackColor = Backcolor;
				MyNode.Name = Name;
				return MyNode;
			}
			catch (Exception excep)
			{
				ProjectData.SetProjectError(excep);
				Exception ex = excep;
				// A failure is reported in a message box, and the method then returns null.
				Interaction.MsgBox("ERROR CreateNode:" + Constants.vbCrLf + ex.ToString());
			    ProjectData.ClearProjectError();
			}
		    return default(TreeNode);
		}


		/// <summary>
		/// Keeps the first three dot-separated parts and adds IP_sub to the fourth. For example,
		/// "a.b.c.10" with 5 gives "a.b.c.15". Parts after the fourth are dropped, and a
		/// non-numeric fourth part makes ToInteger throw.
		/// </summary>
		private string Add_IP(string instring, int IP_sub)
		{
			string[] instring_array = instring.Split(new string[] { "." }, StringSplitOptions.None);
			string result = "";

			if (instring_array.Length > 0)
				result = result + instring_array[0];
			if (instring_array.Length > 1)
				result = result + "." + instring_array[1];
			if (instring_array.Length > 2)
				result = result + "." + instring_array[2];
			if (instring_array.Length > 3)
				result = result + "." + (Conversions.ToInteger(instring_array[3]) + IP_sub);
			return result;
		}

		public void FillTreeview(int tKanalNR)
		{
			// The tree stays disabled and its layout suspended until filling finishes, and both
			// are undone only on the success path at the end.
			TreeView2.Enabled = false;
			TreeView2.SuspendLayout();


			// Rebuilds GlobalFile.Online_Entrys, which the station cases below read per channel
			// index.
			GlobalFile.Generate_Online_entrys();


			// -1 lists every used channel. Any other value takes the single-channel branch.
			if (tKanalNR == -1)
			{
				int Kan_Nr;
				string kan_text;
				bool found;

				var loopTo = GlobalFile.GetChannelCount() - 1;
				for (Kan_Nr = 0; Kan_Nr <= loopTo; Kan_Nr++)
				{
					// Kanal[n, 0] holds the channel's type ID, and 0 marks an unused slot.
					// Kanal[n, 1] supplies the number after "COM-".
					if (GlobalFile.glbProject.Kanal[Kan_Nr, 0] > 0)
					{
						int KanalTypID = GlobalFile.glbProject.Kanal[Kan_Nr, 0];
						// Channel index 0 is shown as number 1, so labels and Kopplung values are
						// 1-based.
						kan_text = "[DRANETRA " + (1 + Kan_Nr).ToString() + "] ";
						if (KanalTypID == 998)
						{
							kan_text = kan_text + GlobalFile.Language.GetString("*frmChannels_VOKTCPIP");
						}
						else if (KanalTypID == 999)
						{
							// Type 999 channels are left out in this mode, but the single-channel
							// branch still lists them.
							continue;
						}
						else if (GlobalFile.ChannelNames[KanalTypID].Name != null && GlobalFile.ChannelNames[KanalTypID].Name.Trim().Length > 0)
						{
							kan_text = kan_text + " " + GlobalFile.ChannelNames[KanalTypID].Name.Trim();
						}

						// A non-empty alias name wins over the remote name, and the label gets
						// only one of the two.
						if (GlobalFile.glbProject.Channel_Alias_Names[Kan_Nr] != null && GlobalFile.glbProject.Channel_Alias_Names[Kan_Nr].Trim().Length > 0)
						{
							kan_text = kan_text + " " + GlobalFile.glbProject.Channel_Alias_Names[Kan_Nr].Trim();
						}
						else if (GlobalFile.glbProject.RemoteName[Kan_Nr].Trim().Length > 0)//Es gibt keinen Alias - Name
						{
							kan_text = kan_text + " " + GlobalFile.glbProject.RemoteName[Kan_Nr].Trim();
						}


						//nachschauen, ob der KNoten schon vorhanden ist....
						found = false;
						// Looks for an existing node with the same key anywhere below the first
						// top-level node. The "COM-" suffix is appended only after this lookup.
						if (TreeView2.Nodes.Count > 0)
						{
							var deesnodes = TreeView2.Nodes[0].Nodes.Find(kan_text, true);
							if (deesnodes != null && deesnodes.Length > 0)
							{
								found = true;
							}

						}


						//give KnotenName
						if (KanalTypID == 50 || KanalTypID == 71)
							kan_text = kan_text + " COM-" + GlobalFile.glbProject.Kanal[Kan_Nr, 1];
						// Every channel node has type 9, icon 10 ("VKK.png") and Number set to the
						// 1-based channel number.
						TreeNode New_KanalNode = CreateNode(kan_text, 9, 10, kan_text, true, Color_Markable, Kan_Nr + 1, false, false, found);

						// Types 50 and 71 group entries by station. Types 41, 57 and 65 also group
						// by station and add a note per station from a settings file. All other
						// types list their entries directly with station filter 0.
						switch (KanalTypID)
						{
							case 50:
							case 71:
								{
									//Koppelnden auflisten
									if (GlobalFile.Online_Entrys[Kan_Nr] != null)
									{
										// Indexed by station number, so each distinct StationsNR
										// 1–255 appears once however many entries share it. A
										// StationsNR outside 0–255 would throw.
										int[] Stationsnummern = new int[256];
										string[] Stationsnotes = new string[256];


										int i = 0;
										var loopTo1 = GlobalFile.Online_Entrys[Kan_Nr].Count - 1;
										for (i = 0; i <= loopTo1; i++)
										{
											if (GlobalFile.Online_Entrys[Kan_Nr][i].StationsNR != 0)
											{
												Stationsnummern[GlobalFile.Online_Entrys[Kan_Nr][i].StationsNR] = GlobalFile.Online_Entrys[Kan_Nr][i].StationsNR;
											}
										}


										for (int k = 0; k <= 255; k++)
										{
											if (Stationsnummern[k] != 0)
											{
												var New_StationsNode = new TreeNode();

												kan_text = GlobalFile.Language.GetString("*frmChannels_StatNr") + " " + Stationsnummern[k];
												found = false;
												if (TreeView2.Nodes.Count > 0)
												{
													var deesnodes = TreeView2.Nodes[0].Nodes.Find(kan_text, true);
													if (deesnodes != null && deesnodes.Length > 0)
													{
														found = true;
													}

												}

												// Number encodes channel and station. For example,
												// channel index 2 and station 5 give 3 × 1000 + 5 =
												// 3005.
												New_StationsNode = CreateNode(kan_text, 9, 10, kan_text, true, Color_Markable, ((Kan_Nr + 1) * 1000) + k, false, false, found);
												AddNodeVDF(New_StationsNode, Kan_Nr + 1, k);

												New_KanalNode.Nodes.Add(New_StationsNode);
											}
										}
									}
									break;
								}
							case 41:
							case 57:
							case 65:
								{
									if (GlobalFile.Online_Entrys[Kan_Nr] != null)
									{
										int[] Stationsnummern = new int[256];
										string[] Stationsnotes = new string[256];


										{
											int i = 0;
											var loopTo2 = GlobalFile.Online_Entrys[Kan_Nr].Count - 1;
											for (i = 0; i <= loopTo2; i++)
											{
												if (GlobalFile.Online_Entrys[Kan_Nr][i].StationsNR != 0)
												{
													Stationsnummern[GlobalFile.Online_Entrys[Kan_Nr][i].StationsNR] = GlobalFile.Online_Entrys[Kan_Nr][i].StationsNR;
												}
											}
										}

										//Stationsnotes holen
										string IniFileChildName = GlobalFile.ChannelNames[KanalTypID].IniFileName;
										string IniFileChildPath = string.Empty;

										//suche erst im projektpfad
										if (System.IO.File.Exists(System.IO.Path.Combine(GlobalFile.glbProject.Path, IniFileChildName)))
											IniFileChildPath = System.IO.Path.Combine(GlobalFile.glbProject.Path, IniFileChildName);
										//sonst im Appl_Path
										else if (System.IO.File.Exists(System.IO.Path.Combine(GlobalFile.AppPath, IniFileChildName)))
											IniFileChildPath = System.IO.Path.Combine(GlobalFile.AppPath, IniFileChildName);

										try
										{
											if (IniFileChildPath != string.Empty)
											{
												System.IO.FileStream IniFileStream = new System.IO.FileStream(IniFileChildPath, System.IO.FileMode.Open, System.IO.FileAccess.Read);
												// Reads the whole file into memory. Length − 1 + 1
												// is simply the file length.
												byte[] bFile = new byte[(int)IniFileStream.Length - 1 + 1];
												IniFileStream.Read(bFile, 0, bFile.Length);
												IniFileStream.Close();
												// Decoded with the system default code page and
												// split only on CRLF line ends.
												string[] Lines = Encoding.Default.GetString(bFile).Split(new string[] { "\r\n" }, StringSplitOptions.None);  // lesen
												bFile = null;

												switch (KanalTypID)
												{
													case 65:
													case 41:
													case 57:
														{
															var loopTo3 = Lines.Length - 1;
															for (int i = 0; i <= loopTo3; i++)
															{
																string Que = "";
																Que = Lines[i];
																if (Que.Trim().Length > 0)
																{
																	// Text after "//" is dropped, and a line of the form
																	// "N=note" stores the note for station N. For
																	// example, "7=panel A // x" stores "panel A " (with
																	// its trailing space) for station 7. Text before "="
																	// that is not numeric reads as station 0.
																	int pos = Strings.InStr(1, Que, "//", CompareMethod.Binary);
																	if (pos > 0) //kommentarzeilen am Ende abschneiden
																		Que = Strings.Left(Que, pos - 1);

																	pos = Strings.InStr(1, Que, "=", CompareMethod.Binary);
																	if (pos > 0) //Stationsnummer "suchen"
																	{
																		int Stat_Nr = (int)Math.Round(Conversion.Val(Strings.Left(Que, pos - 1)));
																		Que = Strings.Right(Que, Strings.Len(Que) - pos);

																		Stationsnotes[Stat_Nr] = Que;
																	}
																}
															}
															break;
														}
												}
											}
										}
										catch (Exception excep)
										{
											ProjectData.SetProjectError(excep);
											Exception ex = excep;
											ProjectData.ClearProjectError();
										}

										//eine Station wurde noch nicht gefunden...
										bool oneFound = false;

										for (int k = 0; k <= 255; k++)
										{
											if (Stationsnummern[k] != 0)
											{
												var New_StationsNode = new TreeNode();

												// The label falls back in order: the note from the
												// file, then the remote name with the station number
												// added to its last part, then "?".
												kan_text = GlobalFile.Language.GetString("*frmChannels_StatNr") + " " + Stationsnummern[k] + ", ";
												if (Stationsnotes[k] != null && Stationsnotes[k].Length > 0)
													kan_text = kan_text + "IP=" + Stationsnotes[k];
												else if (GlobalFile.glbProject.RemoteName[Kan_Nr].Trim().Length > 0)
												{
													kan_text = kan_text + "IP=" + Add_IP(GlobalFile.glbProject.RemoteName[Kan_Nr].Trim(), Stationsnummern[k]);
												}
												else
													kan_text = kan_text + "?";

												found = false;
												if (TreeView2.Nodes.Count > 0)
												{
													var deesnodes = TreeView2.Nodes[0].Nodes.Find(kan_text, true);
													if (deesnodes != null && deesnodes.Length > 0)
													{
														found = true;
													}

												}
												New_StationsNode = CreateNode(kan_text, 9, 10, kan_text, true, Color_Markable, ((Kan_Nr + 1) * 1000) + k, false, false, found);
												AddNodeVDF(New_StationsNode, Kan_Nr + 1, k);

												New_KanalNode.Nodes.Add(New_StationsNode);

												oneFound = true;
											}
										}
										// When no station was found, all of the channel's entries
										// from every station hang directly under the channel node.
										if (!oneFound)
											AddNodeVDF(New_KanalNode, Kan_Nr + 1, -1);
									}
									break;
								}

							default:
								{
									// Other channel types show only the entries with StationsNR 0.
									AddNodeVDF(New_KanalNode, Kan_Nr + 1, 0);
									break;
								}
						}

						TreeView2.Nodes.Add(New_KanalNode);
					}
				}
			}
			else
			{
				// Converts the field KanalNR, not tKanalNR, to the 0-based index. This branch
				// repeats the all-channels construction for that one channel.
				int Kan_Nr = KanalNR - 1;
				string kan_text;
				bool found;

				if (GlobalFile.glbProject.Kanal[Kan_Nr, 0] > 0)
				{
					int KanalTypID = GlobalFile.glbProject.Kanal[Kan_Nr, 0];
					kan_text = "[DRANETRA " + (1 + Kan_Nr).ToString() + "] ";
					if (KanalTypID == 998)
					{
						kan_text = kan_text + GlobalFile.Language.GetString("*frmChannels_VOKTCPIP");
					}
					else if (KanalTypID == 999)
					{
						// Unlike the all-channels loop, type 999 is kept here and given its own
						// translated label.
						kan_text = kan_text + GlobalFile.Language.GetString("*frmChannels_VDFIntern");
					}
					else if (GlobalFile.ChannelNames[KanalTypID].Name != null && GlobalFile.ChannelNames[KanalTypID].Name.Trim().Length > 0)
					{
						kan_text = kan_text + " " + GlobalFile.ChannelNames[KanalTypID].Name.Trim();
					}

					if (GlobalFile.glbProject.Channel_Alias_Names[Kan_Nr] != null && GlobalFile.glbProject.Channel_Alias_Names[Kan_Nr].Trim().Length > 0)
					{
						kan_text = kan_text + " " + GlobalFile.glbProject.Channel_Alias_Names[Kan_Nr].Trim();
					}
					else if (GlobalFile.glbProject.RemoteName[Kan_Nr].Trim().Length > 0)//Es gibt keinen Alias - Name
					{
						kan_text = kan_text + " " + GlobalFile.glbProject.RemoteName[Kan_Nr].Trim();
					}

					//nachschauen, ob der KNoten schon vorhanden ist....
					found = false;
					TreeNode[] deesnodes;
					if (TreeView2.Nodes.Count > 0)
					{
						deesnodes = TreeView2.Nodes[0].Nodes.Find(kan_text, true);
						if (deesnodes != null && deesnodes.Length > 0)
						{
							found = true;
						}

					}


					//give KnotenName
					if (KanalTypID == 50 || KanalTypID == 71)
						kan_text = kan_text + " COM-" + GlobalFile.glbProject.Kanal[Kan_Nr, 1];
					TreeNode New_KanalNode = CreateNode(kan_text, 9, 10, kan_text, true, Color_Markable, Kan_Nr + 1, false, false, found);

					switch (KanalTypID)
					{
						case 50:
						case 71:
							{
								//Koppelnden auflisten
								if (GlobalFile.Online_Entrys[Kan_Nr] != null)
								{
									int[] Stationsnummern = new int[256];
									string[] Stationsnotes = new string[256];


									int i = 0;
									var loopTo2 = GlobalFile.Online_Entrys[Kan_Nr].Count - 1;
									for (i = 0; i <= loopTo2; i++)
									{
										if (GlobalFile.Online_Entrys[Kan_Nr][i].StationsNR != 0)
										{
											Stationsnummern[GlobalFile.Online_Entrys[Kan_Nr][i].StationsNR] = GlobalFile.Online_Entrys[Kan_Nr][i].StationsNR;
										}
									}


									for (int k = 0; k <= 255; k++)
									{
										if (Stationsnummern[k] != 0)
										{
											var New_StationsNode = new TreeNode();

											kan_text = GlobalFile.Language.GetString("*frmChannels_StatNr") + " " + Stationsnummern[k];
											found = false;

											if (TreeView2.Nodes.Count > 0)
											{
												deesnodes = TreeView2.Nodes[0].Nodes.Find(kan_text, true);
												if (deesnodes != null && deesnodes.Length > 0)
												{
													found = true;
												}

											}

											New_StationsNode = CreateNode(kan_text, 9, 10, kan_text, true, Color_Markable, ((Kan_Nr + 1) * 1000) + k, false, false, found);

											AddNodeVDF(New_StationsNode, Kan_Nr + 1, k);
											New_KanalNode.Nodes.Add(New_StationsNode);
										}
									}
								}
								break;
							}
						case 41:
						case 57:
						case 65:
							{
								if (GlobalFile.Online_Entrys[Kan_Nr] != null)
								{
									int[] Stationsnummern = new int[256];
									string[] Stationsnotes = new string[256];


									{
										int i = 0;
										var loopTo3 = GlobalFile.Online_Entrys[Kan_Nr].Count - 1;
										for (i = 0; i <= loopTo3; i++)
										{
											if (GlobalFile.Online_Entrys[Kan_Nr][i].StationsNR != 0)
											{
												Stationsnummern[GlobalFile.Online_Entrys[Kan_Nr][i].StationsNR] = GlobalFile.Online_Entrys[Kan_Nr][i].StationsNR;
											}
										}
									}

									//Stationsnotes holen
									string IniFileChildName = GlobalFile.ChannelNames[KanalTypID].IniFileName;
									string IniFileChildPath = string.Empty;

									//suche erst im projektpfad
									if (System.IO.File.Exists(System.IO.Path.Combine(GlobalFile.glbProject.Path, IniFileChildName)))
										IniFileChildPath = System.IO.Path.Combine(GlobalFile.glbProject.Path, IniFileChildName);
									//sonst im Appl_Path
									else if (System.IO.File.Exists(System.IO.Path.Combine(GlobalFile.AppPath, IniFileChildName)))
										IniFileChildPath = System.IO.Path.Combine(GlobalFile.AppPath, IniFileChildName);

									try
									{
										if (IniFileChildPath != string.Empty)
										{
											System.IO.FileStream IniFileStream = new System.IO.FileStream(IniFileChildPath, System.IO.FileMode.Open, System.IO.FileAccess.Read);
											byte[] bFile = new byte[(int)IniFileStream.Length - 1 + 1];
											IniFileStream.Read(bFile, 0, bFile.Length);
											IniFileStream.Close();
											string[] Lines = Encoding.Default.GetString(bFile).Split(new string[] { "\r\n" }, StringSplitOptions.None);  // lesen
											bFile = null;

											switch (KanalTypID)
											{
												case 65:
												case 41:
												case 57:
													{
														var loopTo4 = Lines.Length - 1;
														for (int i = 0; i <= loopTo4; i++)
														{
															string Que = "";
															Que = Lines[i];
															if (Que.Trim().Length > 0)
															{
																int pos = Strings.InStr(1, Que, "//", CompareMethod.Binary);
																if (pos > 0) //kommentarzeilen am Ende abschneiden
																	Que = Strings.Left(Que, pos - 1);


																pos = Strings.InStr(1, Que, "=", CompareMethod.Binary);
																if (pos > 0) //Stationsnummer "suchen"
																{
																	int Stat_Nr = (int)Math.Round(Conversion.Val(Strings.Left(Que, pos - 1)));
																	Que = Strings.Right(Que, Strings.Len(Que) - pos);

																	Stationsnotes[Stat_Nr] = Que;
																}
															}
														}
														break;
													}
											}
										}
									}
									catch (Exception excep)
									{
										ProjectData.SetProjectError(excep);
										Exception ex = excep;
										ProjectData.ClearProjectError();
									}

									//eine Station wurde noch nicht gefunden...
									bool oneFound = false;

									for (int k = 0; k <= 255; k++)
									{
										if (Stationsnummern[k] != 0)
										{
											var New_StationsNode = new TreeNode();

											kan_text = GlobalFile.Language.GetString("*frmChannels_StatNr") + " " + Stationsnummern[k] + ", ";
											if (Stationsnotes[k] != null && Stationsnotes[k].Length > 0)
												kan_text = kan_text + "IP=" + Stationsnotes[k];
											else if (GlobalFile.glbProject.RemoteName[Kan_Nr].Trim().Length > 0)
											{
												kan_text = kan_text + "IP=" + Add_IP(GlobalFile.glbProject.RemoteName[Kan_Nr].Trim(), Stationsnummern[k]);
											}
											else
												kan_text = kan_text + "?";

											found = false;
											if (TreeView2.Nodes.Count > 0)
											{
												deesnodes = TreeView2.Nodes[0].Nodes.Find(kan_text, true);
												if (deesnodes != null && deesnodes.Length > 0)
												{
													found = true;
												}

											}
											New_StationsNode = CreateNode(kan_text, 9, 10, kan_text, true, Color_Markable, ((Kan_Nr + 1) * 1000) + k, false, false, found);

											AddNodeVDF(New_StationsNode, Kan_Nr + 1, k);
											New_KanalNode.Nodes.Add(New_StationsNode);
											oneFound = true;
										}
									}
									if (!oneFound)
										AddNodeVDF(New_KanalNode, Kan_Nr + 1, -1);
								}
								break;
							}

						default:
							{
								AddNodeVDF(New_KanalNode, Kan_Nr + 1, 0);
								break;
							}
					}

					TreeView2.Nodes.Add(New_KanalNode);

				}
			}// oneKanal

			//abbrechen wenn keine Kanäle...
			if (TreeView2.Nodes == null || TreeView2.Nodes.Count < 1)
			{
				Interaction.MsgBox(GlobalFile.Language.GetString("*Communication_Channel_Query_NOTHING"), MsgBoxStyle.Exclamation, GlobalFile.Language.GetString("*frmVDFExcelExport_SaveVDFCaption"));
				this.Close();
				return;
			}

			//aufgeklappt starten
			TreeView2.ExpandAll();
			// Selecting the first node gives the double-click handler a SelectedNode to read.
			TreeView2.SelectedNode = TreeView2.Nodes[0];

			TreeView2.Enabled = true;
			TreeView2.ResumeLayout();



		}

		/// <summary>
		/// The colors are set and the Load, FormClosing and HelpRequested handlers are attached
		/// before InitializeComponent runs.
		/// </summary>
		public frmKanal_Querverweis(int tKanalNR)
		{
			this.FormClosing += frmKanal_Querverweis_FormClosing;
			this.HelpRequested += frmKanal_Querverweis_HelpRequested;
			this.Load += frmKanal_Querverweis_Load;
			Color_Markable = System.Drawing.Color.LightYellow;
			Color_Marked = System.Drawing.Color.FromArgb(244, 172, 102);
			Color_selectedMarked = System.Drawing.Color.FromArgb(238, 118, 0);
			Color_selected = System.Drawing.Color.LightSkyBlue;
			Color_used = System.Drawing.Color.FromArgb(200, 255, 200);
			Color_Signalused = System.Drawing.Color.FromArgb(171, 220, 251);
			Color_FB_Deactivated = System.Drawing.Color.FromArgb(230, 230, 230);

			// Stored before the form is shown, so that Load sees the channel number.
			KanalNR = tKanalNR;
			InitializeComponent();
		}

		/// <summary>
		/// Leaves KanalNR at 0, so Load fills the tree with all channels.
		/// </summary>
		public frmKanal_Querverweis()
		{
			this.FormClosing += frmKanal_Querverweis_FormClosing;
			this.HelpRequested += frmKanal_Querverweis_HelpRequested;
			this.Load += frmKanal_Querverweis_Load;
			Color_Markable = System.Drawing.Color.LightYellow;
			Color_Marked = System.Drawing.Color.FromArgb(244, 172, 102);
			Color_selectedMarked = System.Drawing.Color.FromArgb(238, 118, 0);
			Color_selected = System.Drawing.Color.LightSkyBlue;
			Color_used = System.Drawing.Color.FromArgb(200, 255, 200);
			Color_Signalused = System.Drawing.Color.FromArgb(171, 220, 251);
			Color_FB_Deactivated = System.Drawing.Color.FromArgb(230, 230, 230);
			InitializeComponent();
		}

		/// <summary>
		/// Reads SelectedNode rather than e.Node. Only VDF leaves hold a "/" in their Tag text; an
		/// ObjectTag's ToString yields its type name, which splits into one part and is ignored.
		/// </summary>
		private void TreeView2_NodeMouseDoubleClick(object sender, TreeNodeMouseClickEventArgs e)
		{
			if (TreeView2.SelectedNode.Name != null)
			{
				string Postext = "";
				try
				{
					// A node without a Tag throws here, and the catch leaves Postext empty, so
					// nothing opens.
					Postext = TreeView2.SelectedNode.Tag.ToString();
				}
				catch (Exception excep)
				{
					ProjectData.SetProjectError(excep);
					Exception ex = excep;
					ProjectData.ClearProjectError();
				}

				if (Postext != null && Postext.Length > 0)
				{
					string[] Pos = Postext.Split(new string[] { "/" }, StringSplitOptions.None);
					if (Pos.Length == 2)
					{
						frmVDFGruppe VDFGruppe = frmVDFGruppe.getInstance();
						PVADR Adresse = new PVADR();
						// "003/017" gives GR 3 and PV 17. The checked casts throw if a value does
						// not fit in a short.
						Adresse.GR = checked((short)Conversions.ToInteger(Pos[0]));
						Adresse.PV = checked((short)Conversions.ToInteger(Pos[1]));
						Adresse.BitAnzahl = 16;
						// The shared editor is restored if it is minimized and shown before
						// Set_ActualPV moves it to the address, and then it is raised above this
						// form.
						VDFGruppe.ShowInTaskbar = true;
						if (VDFGruppe.WindowState == FormWindowState.Minimized)
							VDFGruppe.WindowState = FormWindowState.Normal;
						VDFGruppe.Show();
						VDFGruppe.Set_ActualPV(Adresse);
						VDFGruppe.BringToFront();
					}
				}
			}
		}

		/// <summary>
		/// Node kinds for ObjectTag.Typ. This form only creates nodes of type 9 (Communication).
		/// </summary>
		public enum Knot_Type : int
		{
			Project = 0,
			ProjectRoot = 1,
			UserKnot = 2,
			Picture = 3,
			FB = 4,
			VB = 5,
			Protocoll = 6,
			Alarms = 7,
			Recept = 8,
			Communication = 9,
			Database = 10,
			HTML = 11,
			Container = 12,
			ProjectResourcen = 13,
			ProjectProperties = 14,
			VDF = 15,
			Resourcen_Picture = 16,
			Resourcen_Container = 17,
			Picture_Copy = 102,
			FB_Copy = 103,
			VB_Copy = 104,
			Protocoll_Copy = 105,
			Alarms_Copy = 106,
			Recept_Copy = 107,
			Communication_Copy = 108,
			Database_Copy = 109,
			HTML_Copy = 110,
			Container_Copy = 111,
			VDF_Copy = 112,
		}

		/// <summary>
		/// Stored in the Tag of channel and station nodes. Filename, Marked and FullPath are never
		/// set here.
		/// </summary>
		public struct ObjectTag
		{
			public int Typ;
			public int Number;
			public string Name;
			public string Filename;
			public int Icon;
			public bool Moveable;
			public bool Locked;
			public bool Dropable;
			public bool Marked;
			public int SignalUsed;
			public bool Used;
			public string FullPath;
		}

		/// <summary>
		/// These values follow the key order of ImageList1. This form uses Communication (10) for
		/// channel and station nodes and VDF (12) for entry leaves.
		/// </summary>
		public enum Project_ICONS : int
		{
			Struktur = 0,
			Picture = 1,
			Container = 2,
			Alarms = 3,
			Recept = 4,
			Protocoll = 5,
			FB = 6,
			VBASIC = 7,
			HTML = 8,
			Properties = 9,
			Communication = 10,
			Database = 11,
			VDF = 12,
			Resourcen = 13,
			Picture_copy = 14,
			Container_Copy = 15,
			VB_copy = 16,
			FB_copy = 17,
			Protocoll_Copy = 18,
			Alarms_Copy = 19,
			Recept_Copy = 20,
			Communication_Copy = 21,
			Database_Copy = 22,
			HTML_Copy = 23,
			VDF_Copy = 24,
		}
	}
}
