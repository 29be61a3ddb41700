/*
 * Fetches the item list of the OPC server for one channel and shows it as a checkbox list, a data
 * grid or a dotted-path tree, from which items can be dragged out as text records. The first tick
 * of the designer-enabled timer, or the refresh button, calls HoleItems, which fills all three
 * views in the same pass. The list, grid and tree drag sources each build the same record,
 * "VDF_INSERT;OPC;<item>;<type code>;<KanalNr>;" followed by a carriage return. The type code is
 * the index of the item's translated type label in the VarTypeN order used by HoleItems. KanalNr
 * and the mode must be set before the form loads, because Load reads the server name through
 * KanalNr.
 */
using System;
using Microsoft.VisualBasic;
using System.Collections;
using System.Collections.Generic;
using Microsoft.VisualBasic.CompilerServices;
using System.Windows.Forms;
using System.Drawing;

namespace ValvoTra
{
	public partial class frmOPC_ITEM_LIST_old : Form
	{

		/// <summary>
		/// Holds the ListView handed back to the caller; it stays null until OK is clicked.
		/// </summary>
		private ListView m_Listview = null;

		private bool m_GlobalNamenÜberschreiben;
		private bool m_GlobalNamenGenerieren;

		private bool m_Changed;
		private int m_Kanalnr;
		/// <summary>
		/// Remote server name read in Load from the project by channel; HoleItems only scans when
		/// it is not an empty string.
		/// </summary>
		private string ServerName = null;
		/// <summary>
		/// Drag payload built by CheckSelected for the selected tree leaf; an empty string means
		/// there is nothing to drag.
		/// </summary>
		private string treeviewDoDropData;

		/// <summary>
		/// Full dotted path of the last tree leaf resolved by CheckSelected; this form only writes
		/// it.
		/// </summary>
		private string treeviewSelectedStringFull;
        /// <summary>
        /// Display mode: 0 shows the checkbox ListView, 1 shows the data grid; other values leave
        /// the designer visibility in place.
        /// </summary>
        private int m_Modus;
        /// <summary>
        /// The open search window, if any; Button3 only opens a new one when this is null or has
        /// been disposed.
        /// </summary>
        private frmSearch m_searchWindow = null;

		/// <summary>
		/// Switching checkboxes off also hides the invert checkbox and allows multi-select, which
		/// ListView1_MouseDown needs to drag several rows at once; switching them back on does not
		/// restore either setting.
		/// </summary>
		public bool Checkboxes {
			get { return ListView1.CheckBoxes; }
			set {
				ListView1.CheckBoxes = value;
				if (!value) {
					CheckBox1.Visible = false;
					ListView1.MultiSelect = true;
				}
			}
		}

		/// <summary>
		/// Channel number, used 1-based: Load reads RemoteName[KanalNr - 1], and it is also the
		/// last field of every drag record.
		/// </summary>
		public int KanalNr {
			get { return m_Kanalnr; }
			set { m_Kanalnr = value; }
		}

		/// <summary>
		/// Read by the caller after the form closes; btnOK_Click sets it to the live ListView1, so
		/// the caller sees the items and their checked state.
		/// </summary>
		public ListView Liste {
			get { return m_Listview; }
			set { m_Listview = value; }
		}

		public bool GlobalNamenÜberschreiben {
			get { return m_GlobalNamenÜberschreiben; }
			set { m_GlobalNamenÜberschreiben = value; }
		}

		/// <summary>
		/// Turning generation off also forces the overwrite flag off, so overwriting is never set
		/// without generation.
		/// </summary>
		public bool GlobalNamenGenerieren {
			get { return m_GlobalNamenGenerieren; }
			set {
				m_GlobalNamenGenerieren = value;
				if (!value)
					GlobalNamenÜberschreiben = false;
			}
		}

		public bool Changed {
			get { return m_Changed; }
			set { m_Changed = value; }
		}

		/// <summary>
		/// OK publishes the list and marks the result as changed; the Cancel button leaves Liste
		/// and Changed as they were.
		/// </summary>
		private void btnOK_Click(object sender, EventArgs e)
		{
			Liste = ListView1;
			Changed = true;
			Close();
		}

        public frmOPC_ITEM_LIST_old()
		{
			Load += frmOPC_ITEM_LIST_Load;

			// Dieser Aufruf ist für den Windows Form-Designer erforderlich.
			InitializeComponent();

			// Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
			treeviewDoDropData = "";
			treeviewSelectedStringFull = "";
		}

		/// <summary>
		/// Same setup as the default constructor, but it also stores the display mode that Load and
		/// HoleItems use to choose between the list and the grid.
		/// </summary>
		public frmOPC_ITEM_LIST_old(int Modus)
		{
			Load += frmOPC_ITEM_LIST_Load;

			// Dieser Aufruf ist für den Windows Form-Designer erforderlich.
			InitializeComponent();

			// Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
			treeviewDoDropData = "";
			treeviewSelectedStringFull = "";
			m_Modus = Modus;
		}

		/// <summary>
		/// Builds the list columns, resolves the server name, lays the hidden tree over the list
		/// and swaps the tree and list buttons, then shows the view for the mode.
		/// </summary>
		private void frmOPC_ITEM_LIST_Load(object sender, EventArgs e)
		{
			GlobalFile.SetLanguageInForm(this);
			Text = GlobalFile.Language.GetString(Text);

			// setzt die Column-Header und fügt sie der Liste hinzu
			ColumnHeader[] chArray = {
				new ColumnHeader(),
				new ColumnHeader(),
				new ColumnHeader(),
				new ColumnHeader()
			};

			chArray[0].Text = GlobalFile.Language.GetString("*ITEMNAME");
			chArray[0].Width = 300;
			chArray[1].Text = GlobalFile.Language.GetString("*VarType");
			chArray[1].Width = 120;
			chArray[2].Text = GlobalFile.Language.GetString("*ItemDescription");
			chArray[2].Width = 200;
			chArray[3].Text = GlobalFile.Language.GetString("*Scanrate");
			chArray[3].Width = 80;
			chArray[3].TextAlign = HorizontalAlignment.Right;
			// The ListView columns are added in this order (name, type, description, scan rate);
			// HoleItems adds subitems and reads Columns[0] and [2] by the same positions.
			ListView1.Columns.AddRange(chArray);

			// The server name comes from the project by channel, e.g. KanalNr 2 reads
			// RemoteName[1]; it also becomes the window title.
			ServerName = GlobalFile.glbProject.RemoteName[KanalNr - 1];
			Text = ServerName;

			// The tree takes the list's bounds, so switching views shows it in the same place.
			TreeView1.Size = ListView1.Size;
			TreeView1.Location = ListView1.Location;
			TreeView1.Visible = false;
			Button_TreeviewDarstellung.Visible = true;
			Button_ListviewDarstellung.Size = Button_TreeviewDarstellung.Size;
			Button_ListviewDarstellung.Location = Button_TreeviewDarstellung.Location;
			Button_ListviewDarstellung.Visible = false;
			GlobalFile.SetLanguageInForm(this);
			// Translates every top-level control caption; captions starting with "*" are language
			// keys set in the designer.
			foreach (Control con in Controls) {
				con.Text = GlobalFile.Language.GetString(con.Text);
			}
			// Grid header texts are also keys, so they are translated separately.
			foreach (DataGridViewColumn con in dgvResults.Columns) {
				con.HeaderCell.Value = GlobalFile.Language.GetString(Conversions.ToString(con.HeaderCell.Value));
			}
			Text = GlobalFile.Language.GetString(Text);
			// Mode 0 also hides the search button, because search works only on the grid.
			switch (m_Modus) {
				case 0:
					ListView1.Visible = true;
					dgvResults.Visible = false;
					Button3.Visible = false;
					break;
				case 1:
					ListView1.Visible = false;
					dgvResults.Visible = true;
					break;
			}
		}

		private void Button1_Click(object sender, EventArgs e)
		{
			HoleItems();
		}

		/// <summary>
		/// Clears and refills the list, tree and grid from the server's item list, colors grid
		/// rows, sizes list columns and sets the title to the item count. An empty server name
		/// skips the scan but still applies the mode's view. The wait cursor is reset at the end
		/// even if the scan fails.
		/// </summary>
		public void HoleItems()
		{
			OPC_ITEM_Browser.ItemStruc itmstrc = default;
			UseWaitCursor = true;
			try {
				// Clearing all three views first keeps a repeated refresh from duplicating
				// entries.
				ListView1.Items.Clear();
				TreeView1.Nodes.Clear();
				dgvResults.Rows.Clear();

				try {
					if (Operators.CompareString(ServerName, "", false) != 0) {
						Text = "scanning " + ServerName + " ....";
						// The order of this array sets the type codes: the index into it (0 to 7)
						// is the code written into drag records.
						string[] VarTypeN = {
							GlobalFile.Language.GetString("*VDFAbsolut"),
							GlobalFile.Language.GetString("*VDFBOOLEAN"),
							GlobalFile.Language.GetString("*VDFByte"),
							GlobalFile.Language.GetString("*VDFINTEGER"),
							GlobalFile.Language.GetString("*VDFDINT"),
							GlobalFile.Language.GetString("*VDFREAL"),
							GlobalFile.Language.GetString("*VDFSTRING"),
							GlobalFile.Language.GetString("*VDFWORD")
						};

						SortedList Items_L = new SortedList();

						// Returns null or an empty list when there is nothing to show; both cases
						// only update the title.
						Items_L = OPC_ITEM_Browser.GetItemList(ServerName, this);

						if (Items_L != null) {
							if (Items_L.Count > 0) {
								// Current node per path depth: C[k] is the node for segment k of
								// the item being inserted, which allows 21 levels.
								TreeNode[] C = {
									default,
									default,
									default,
									default,
									default,
									default,
									default,
									default,
									default,
									default,
									default,
									default,
									default,
									default,
									default,
									default,
									default,
									default,
									default,
									default,
									default
								};

								// itemLF and itemD track the longest item id and description for
								// column sizing; usez drives the alternating grid row colors.
								int itemLF = 0;
								int itemD = 0;
								int itemC = 0;
								int w = 0;
								int usez = 0;
								int @as = 0;
								for (int i = 0, loopTo = Items_L.Count - 1; i <= loopTo; i++) {
									object itemEntry = Items_L.GetByIndex(i);
									// A null entry becomes a default struct, whose ValueType
									// matches no case, so it adds nothing.
									itmstrc = itemEntry == null ? default(OPC_ITEM_Browser.ItemStruc) : (OPC_ITEM_Browser.ItemStruc)itemEntry;

									//treeview
									switch (itmstrc.ValueType) {
										// Only these value types are listed; the types 9, 10, 12,
										// 13, 15 and any others add no row, list item or tree
										// node.
										case 2:
										case 3:
										case 4:
										case 5:
										case 6:
										case 7:
										case 8:
										case 11:
										case 14:
										case 16:
										case 17:
										case 18:
										case 19:
										case 20:
										case 21: {
												// The item id is split on dots into tree levels,
												// e.g. "A.B.C" gives [A, B, C].
												string[] folgeItems = Strings.Split(itmstrc.ItemID, ".", -1, CompareMethod.Binary);
												if (folgeItems.Length > 0) {
													// An id without a dot becomes a root node directly,
													// with no duplicate check.
													if (folgeItems.Length < 2) {
														TreeView1.Nodes.Add(folgeItems[0]);
													}
													else {
														bool NodeVorhanden;
														NodeVorhanden = false;
														// The root segment is reused if a root with the same
														// text (case-sensitive) exists; otherwise it is
														// added.
														foreach (TreeNode T in TreeView1.Nodes) {
															if (string.Compare(T.Text, folgeItems[0], false) == 0) {
																NodeVorhanden = true;
																break;
															}
														}
														if (!NodeVorhanden)
															TreeView1.Nodes.Add(folgeItems[0]);
														// sicherstllen, dass ein Child an Node 1 hängt
														foreach (TreeNode T1 in TreeView1.Nodes) {
															// No break here, so when several roots share the
															// text, the last one becomes C[0].
															if (string.Compare(T1.Text, folgeItems[0], false) == 0) {
																C[0] = T1;
															}
														}
														// Nodes 2 bis Ende
														if (folgeItems.Length <= C.Length) {
															// For "A.B.C": at j=1 (3 > 2), B is found or added
															// under A and becomes C[1]; at j=2 (3 > 3 is false),
															// C is added as a leaf under B. Paths with more
															// segments than C holds get no tree nodes but still
															// get list and grid rows.
															for (int j = 1, loopTo1 = folgeItems.Length - 1; j <= loopTo1; j++) {
																if (folgeItems.Length > j + 1) {
																	NodeVorhanden = false;
																	foreach (TreeNode T2 in C[j - 1].Nodes) {
																		if (string.Compare(T2.Text, folgeItems[j], false) == 0) {
																			NodeVorhanden = true;
																			break;
																		}
																	}
																	if (!NodeVorhanden)
																		C[j - 1].Nodes.Add(folgeItems[j]);
																	foreach (TreeNode T3 in C[j - 1].Nodes) {
																		if (string.Compare(T3.Text, folgeItems[j], false) == 0) {
																			C[j] = T3;
																			break;
																		}
																	}
																}
																else {
																	// The last segment is always added as a new leaf,
																	// even if a sibling has the same text.
																	C[j - 1].Nodes.Add(folgeItems[j]);
																}
															}
														}
													}
												}

												// Column 0 of the list and the grid holds the full
												// item id, which CheckSelected later matches against
												// the tree path.
												ListViewItem li = ListView1.Items.Add(itmstrc.ItemID, 0);

												//Listview-Datagridview
												dgvResults.Rows.Add();
												// The value is set on the row just added, which is
												// the last row.
												dgvResults[0, dgvResults.Rows.Count - 1].Value = itmstrc.ItemID;
												if (itmstrc.ItemID.Length > itemLF)
													itemLF = itmstrc.ItemID.Length;

												// Maps the value type to a VarTypeN index, e.g. type
												// 5 gives itemC 5 and type 16 gives itemC 2; itemC
												// keeps its previous value when no case matches.
												switch (itmstrc.ValueType) {
													case 1:
														itemC = 0;
														break;
													case 2:
														itemC = 3;
														break;
													case 3:
														itemC = 4;
														break;
													case 4:
													case 5:
													case 6:
														itemC = 5;
														break;
													case 7:
													case 8:
														itemC = 6;
														break;
													case 11:
														itemC = 1;
														break;
													case 14:
														itemC = 5;
														break;
													case 16:
														itemC = 2;
														break;
													case 17:
													case 18:
														itemC = 7;
														break;
													case 19:
													case 20:
													case 21:
														itemC = 4;
														break;
												}
												// The type label written here is the text that the
												// drag handlers later compare back against the same
												// translated keys.
												li.SubItems.Add(VarTypeN[itemC]);
												dgvResults[1, dgvResults.Rows.Count - 1].Value = VarTypeN[itemC];

												li.SubItems.Add(itmstrc.Description);
												dgvResults[2, dgvResults.Rows.Count - 1].Value = itmstrc.Description;
												if (itmstrc.Description.Length > itemD)
												{
													itemD = itmstrc.Description.Length;
												}

												string mydbl = "";
												// Scan rate is bucketed into a label by upper bound,
												// e.g. 750 is not below 500 but is below 5000, so it
												// gets the 1-second label; 300000 and above get the
												// 5-minute label.
												if (itmstrc.ScanRate < 500d) {
													mydbl = GlobalFile.Language.GetString("*VDFIntrvl_max");
												}
												else if (itmstrc.ScanRate < 5000d) {
													mydbl = GlobalFile.Language.GetString("*VDFIntrvl_1sec");
												}
												else if (itmstrc.ScanRate < 10000d) {
													mydbl = GlobalFile.Language.GetString("*VDFIntrvl_5sec");
												}
												else if (itmstrc.ScanRate < 30000d) {
													mydbl = GlobalFile.Language.GetString("*VDFIntrvl_10sec");
												}
												else if (itmstrc.ScanRate < 60000d) {
													mydbl = GlobalFile.Language.GetString("*VDFIntrvl_30sec");
												}
												else if (itmstrc.ScanRate < 300000d) {
													mydbl = GlobalFile.Language.GetString("*VDFIntrvl_1min");
												}
												else {
													mydbl = GlobalFile.Language.GetString("*VDFIntrvl_5min");
												}
												li.SubItems.Add(mydbl);
												dgvResults[3, dgvResults.Rows.Count - 1].Value = mydbl;
												break;
											}
										case 9:
										case 10:
											break;
										case 12:
										case 13:
											break;
										case 15:
											break;
									}
									//datagridview
									try {
										// Rows alternate green and yellow: usez goes 1 (green),
										// then 2 (yellow, reset to 0), and so on, coloring the
										// last grid row each time.
										if (dgvResults.Rows.Count > 0) {
											usez = usez + 1;
											if (usez == 1) {
												for (w = 0; w <= dgvResults.ColumnCount - 1; w++)
													dgvResults[w, dgvResults.Rows.Count - 1].Style.BackColor = Color.FromArgb(200, 255, 200);
											}
											else {
												for (@as = 0; @as <= dgvResults.ColumnCount - 1; @as++)
													dgvResults[@as, dgvResults.Rows.Count - 1].Style.BackColor = Color.FromArgb(255, 255, 200);
												usez = 0;
											}
										}
									}
									catch (Exception ex) {
									}
								}
								// Title shows the server and the final list count.
								Text = ServerName + " " + ListView1.Items.Count + " items";
								// The name column is sized from the longest id, e.g. font size
								// 8.25 and 20 characters give 8.25 × 22 = 181.5, rounded to 182.
								ListView1.Columns[0].Width = (int)Math.Round((ListView1.Font.Size * (itemLF + 2)));
								// The description column is collapsed to width 0 when no
								// description is longer than one character.
								if (itemD > 1) {
									ListView1.Columns[2].Width = (int)Math.Round((ListView1.Font.Size * (itemD + 2)));
								}
								else {
									ListView1.Columns[2].Width = 0;
								}
							}
							else {
								Text = "no items for " + ServerName + " ....";
							}
						}
						else {
							Text = "no items for " + ServerName + " ....";
						}
					}

					// Shows the view for the mode again, after the scan has filled all views.
					if (m_Modus == 0) {
						ListView1.Visible = true;
						dgvResults.Visible = false;
					}
					else {
						dgvResults.Visible = true;
						ListView1.Visible = false;
					}
				}
				catch (Exception ex) {
					// Errors inside the scan are shown in a message box; errors outside it are
					// ignored.
					Interaction.MsgBox("Error itemlist \r\n" + ex.ToString());
				}
			}
			catch (Exception ex) {
			}
			UseWaitCursor = false;
		}

		private void btnClose_Click(object sender, EventArgs e)
		{
			Close();
		}




		private void Timer1_Tick(object sender, EventArgs e)
		{
			// Disabling first makes the timer a one-shot, so the items load once after the form
			// opens.
			Timer1.Enabled = false;
			HoleItems();
		}

		/// <summary>
		/// Flips every item's check mark whatever the box's new state, so checked items become
		/// unchecked and the other way round.
		/// </summary>
		private void CheckBox1_CheckedChanged(object sender, EventArgs e)
		{
			try {
				if (ListView1.Items.Count >= 1) {
					for (int i = 0, loopTo = ListView1.Items.Count - 1; i <= loopTo; i++) {
						ListView1.Items[i].Checked = !ListView1.Items[i].Checked;
					}
				}
			}
			catch (Exception ex) {
			}
		}

		/// <summary>
		/// Starts a copy drag of the selected rows as drag records; this only happens when
		/// checkboxes are off, since with checkboxes a click toggles items.
		/// </summary>
		private void ListView1_MouseDown(object sender, MouseEventArgs e)
		{
			try {
				if (!ListView1.CheckBoxes) {
					string myItem_I = "";
					ListView.SelectedIndexCollection selectedItem_I = ListView1.SelectedIndices;

					// One record per selected row, e.g. "Plant.Tank1.Level" with the REAL label on
					// channel 2 gives "VDF_INSERT;OPC;Plant.Tank1.Level;5;2;" and a carriage
					// return.
					for (int i = 0, loopTo = selectedItem_I.Count - 1; i <= loopTo; i++) {
						{
							var list_ListViewitem = ListView1.Items[selectedItem_I[i]];
							myItem_I = myItem_I + "VDF_INSERT;";
							myItem_I = myItem_I + "OPC;";
							myItem_I = myItem_I + list_ListViewitem.SubItems[0].Text + ";";

							// The type code is found by comparing subitem 1 with the translated
							// labels; if no label matches, the record has no type field.
							string strItemType = list_ListViewitem.SubItems[1].Text;
							int adjuster = 0;
							if (string.Compare(strItemType, GlobalFile.Language.GetString("*VDFAbsolut"), false) == 0) {
								myItem_I = myItem_I + "0;";
								//Absolut R4
								adjuster = 1;
							}
							else if (string.Compare(strItemType, GlobalFile.Language.GetString("*VDFBOOLEAN"), false) == 0) {
								myItem_I = myItem_I + "1;";
								//to disPlay
								adjuster = 1;
							}
							else if (string.Compare(strItemType, GlobalFile.Language.GetString("*VDFByte"), false) == 0) {
								myItem_I = myItem_I + "2;";
								adjuster = 1;
							}
							else if (string.Compare(strItemType, GlobalFile.Language.GetString("*VDFINTEGER"), false) == 0) {
								myItem_I = myItem_I + "3;";
								adjuster = 1;
							}
							else if (string.Compare(strItemType, GlobalFile.Language.GetString("*VDFDINT"), false) == 0) {
								myItem_I = myItem_I + "4;";
								adjuster = 2;
							}
							else if (string.Compare(strItemType, GlobalFile.Language.GetString("*VDFREAL"), false) == 0) {
								myItem_I = myItem_I + "5;";
								adjuster = 2;
							}
							else if (string.Compare(strItemType, GlobalFile.Language.GetString("*VDFSTRING"), false) == 0) {
								myItem_I = myItem_I + "6;";
								adjuster = 1;
							}
							else if (string.Compare(strItemType, GlobalFile.Language.GetString("*VDFWORD"), false) == 0) {
								myItem_I = myItem_I + "7;";
								adjuster = 1;
							}
							myItem_I = myItem_I + KanalNr + ";";
							myItem_I = myItem_I + "\r";
						}
					}
					// The drag only starts if at least one row produced a record.
					if (myItem_I.Length > 0)
						ListView1.DoDragDrop(myItem_I, DragDropEffects.Copy);
				}
			}
			catch (Exception ex) {
			}
		}

		/// <summary>
		/// Resolves the selected tree node into drag data and selects the matching list item. Nodes
		/// with children clear the drag data; only leaves produce a record.
		/// </summary>
		public void CheckSelected()
		{
			try {
				if (TreeView1.SelectedNode != null) {
					TreeNode SelectedTreeStructure = TreeView1.SelectedNode;
					TreeNode SelectedNode = TreeView1.SelectedNode;
					if (SelectedTreeStructure.Nodes.Count > 0) {
						treeviewDoDropData = "";
					}
					else {
						// kompletter Stringaufbau des Knotens ( Item.Item.Item )
						string PathResult = SelectedTreeStructure.Text;
						string PathResultFull = SelectedTreeStructure.Text;
						// Walks up the parents and prepends each one with a dot, e.g. leaf "Level"
						// under "Tank1" under "Plant" gives "Plant.Tank1.Level".
						while (SelectedTreeStructure != null) {
							if (SelectedTreeStructure.Parent != null) {
								SelectedTreeStructure = SelectedTreeStructure.Parent;
								PathResultFull = SelectedTreeStructure.Text + "." + PathResultFull;
							}
							else {
								SelectedTreeStructure = null;
							}
						}
						if (PathResultFull.Length > 0) {
							treeviewSelectedStringFull = PathResultFull;

							// ermittelter Knoten in Itemslist finden
							string myItem_I = "";
							myItem_I = myItem_I + "VDF_INSERT;";
							myItem_I = myItem_I + "OPC;";
							myItem_I = myItem_I + PathResultFull + ";";
							// Looks for the list item whose id equals the full path
							// (case-sensitive); it selects the item, scrolls it into view and adds
							// the type code and channel from that item.
							for (int i = 0, loopTo = ListView1.Items.Count - 1; i <= loopTo; i++) {
								if (string.Compare(PathResultFull, ListView1.Items[i].SubItems[0].Text, false) == 0) {
									ListView1.Items[i].Selected = true;
									ListView1.EnsureVisible(i);
									string strItemType_B = ListView1.Items[i].SubItems[1].Text;
									if (string.Compare(strItemType_B, GlobalFile.Language.GetString("*VDFAbsolut"), false) == 0) {
										myItem_I = myItem_I + "0;";
									}
									else if (string.Compare(strItemType_B, GlobalFile.Language.GetString("*VDFBOOLEAN"), false) == 0) {
										myItem_I = myItem_I + "1;";
									}
									else if (string.Compare(strItemType_B, GlobalFile.Language.GetString("*VDFByte"), false) == 0) {
										myItem_I = myItem_I + "2;";
									}
									else if (string.Compare(strItemType_B, GlobalFile.Language.GetString("*VDFINTEGER"), false) == 0) {
										myItem_I = myItem_I + "3;";
									}
									else if (string.Compare(strItemType_B, GlobalFile.Language.GetString("*VDFDINT"), false) == 0) {
										myItem_I = myItem_I + "4;";
									}
									else if (string.Compare(strItemType_B, GlobalFile.Language.GetString("*VDFREAL"), false) == 0) {
										myItem_I = myItem_I + "5;";
									}
									else if (string.Compare(strItemType_B, GlobalFile.Language.GetString("*VDFSTRING"), false) == 0) {
										myItem_I = myItem_I + "6;";
									}
									else if (string.Compare(strItemType_B, GlobalFile.Language.GetString("*VDFWORD"), false) == 0) {
										myItem_I = myItem_I + "7;";
									}
									myItem_I = myItem_I + KanalNr + ";";
									myItem_I = myItem_I + "\r";
									break;
								}
								// Items checked before the match are deselected; items after it
								// keep their selection.
								ListView1.Items[i].Selected = false;
							}
							// This is always true here, so a leaf always sets drag data; without a
							// match the record stops after the path.
							if (myItem_I.Length > 0)
								treeviewDoDropData = myItem_I;
						}
					}
					// The tree selection is set back to the node that was selected on entry.
					TreeView1.SelectedNode = SelectedNode;
				}
			}
			catch (Exception ex) {
			}
		}

		/// <summary>
		/// Switches to the tree view and swaps the two view buttons, which share one position.
		/// </summary>
		private void Button_TreeviewDarstellung_Click(object sender, EventArgs e)
		{
			try {
				TreeView1.Visible = true;
				ListView1.Visible = false;
				dgvResults.Visible = false;
				Button_ListviewDarstellung.Visible = true;
				Button_TreeviewDarstellung.Visible = false;
			}
			catch (Exception ex) {
			}
		}

		/// <summary>
		/// Hides the tree and shows the list or the grid according to the mode.
		/// </summary>
		private void Button_ListviewDarstellung_Click(object sender, EventArgs e)
		{
			try {
				TreeView1.Visible = false;
                checked {
                    switch (m_Modus)
                    {
                        case 0:
                            ListView1.Visible = true;
                            dgvResults.Visible = false;
                            break;
                        case 1:
                            ListView1.Visible = false;
                            dgvResults.Visible = true;
                            break;
                    }
                }
                Button_TreeviewDarstellung.Visible = true;
				Button_ListviewDarstellung.Visible = false;
			}
			catch (Exception ex) {
			}
		}

		/// <summary>
		/// Each move with the left button held resolves the selected leaf again; DoDragDrop returns
		/// only when the drag ends, after which the data is cleared.
		/// </summary>
		private void TreeView1_MouseMove(object sender, MouseEventArgs e)
		{
			try {
				if (e.Button == MouseButtons.Left) {
					CheckSelected();
					if (treeviewDoDropData.Length > 0) {
						TreeView1.DoDragDrop(treeviewDoDropData, DragDropEffects.Copy);
						treeviewDoDropData = "";
					}
				}
			}
			catch (Exception ex) {
			}
		}

		/// <summary>
		/// Opens the search window on the grid and switches to the grid view; while a window is
		/// open, further clicks do nothing.
		/// </summary>
		private void Button3_Click(object sender, EventArgs e)
		{
			if ((object.ReferenceEquals(m_searchWindow, null) || m_searchWindow.IsDisposed)) {
                TreeView1.Visible = false;
				dgvResults.Visible = true;
				Button_TreeviewDarstellung.Visible = true;
				Button_ListviewDarstellung.Visible = false;
                DataGridView v2 = dgvResults;
                m_searchWindow = new frmSearch(ref v2, false);
                // Assigning back through the property runs its setter, which unhooks and rehooks
                // the grid's click and mouse handlers, so each stays attached once.
                dgvResults = v2;
                m_searchWindow.Show();
            }
		}

        private void dgvResults_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {
        }



        /// <summary>
        /// Text of the last grid selection used for a drag; dgvResults_MouseDown compares against
        /// it.
        /// </summary>
        string clippy = "";

        /// <summary>
        /// Builds drag records from the selected grid rows using the grid's clipboard text, with
        /// rows separated by line breaks and cells by tabs. Cell 0 is the item id and cell 1 the
        /// type label, following the column order ITEMNAME, VarType.
        /// </summary>
        private void dgvResults_MouseDown(object sender, MouseEventArgs e)
		{
            try
            {
                // Nothing happens without a selection.
                if (dgvResults.GetCellCount(DataGridViewElementStates.Selected) > 0)
                {
                    DataObject datao = dgvResults.GetClipboardContent();

                    // A selection with the same text as the last drag returns without starting a
                    // new drag; only a changed selection is dragged.
                    if (string.Compare(datao.GetText(), clippy, false) != 0)
                    {
                        clippy = datao.GetText();
                    }
                    else
                    {
                        return;
                        //override false drop
                    }

                    string myItem_I = "";
                    // CRLF is turned into CR before splitting, so each row ends up as one entry.
                    string[] arrRows = Strings.Split(clippy.Replace("\r\n", "\r"), "\r", -1, CompareMethod.Binary);
                    if (arrRows.Length > 0)
                    {
                        for (int i = 0, loopTo = arrRows.Length - 1; i <= loopTo; i++)
                        {
                            string[] arrRow = Strings.Split(arrRows[i], "\t", -1, CompareMethod.Binary);
                            // Rows with fewer than two cells cannot supply a type label and are
                            // skipped.
                            if (arrRow.Length > 1)
                            {
                                {
                                    myItem_I = myItem_I + "VDF_INSERT;";
                                    myItem_I = myItem_I + "OPC;";
                                    myItem_I = myItem_I + arrRow[0] + ";";

                                    string strItemType = arrRow[1];
                                    int adjuster = 0;
                                    if (string.Compare(strItemType, GlobalFile.Language.GetString("*VDFAbsolut"), false) == 0)
                                    {
                                        myItem_I = myItem_I + "0;";
                                        //Absolut R4
                                        adjuster = 1;
                                    }
                                    else if (string.Compare(strItemType, GlobalFile.Language.GetString("*VDFBOOLEAN"), false) == 0)
                                    {
                                        myItem_I = myItem_I + "1;";
                                        //to disPlay
                                        adjuster = 1;
                                    }
                                    else if (string.Compare(strItemType, GlobalFile.Language.GetString("*VDFByte"), false) == 0)
                                    {
                                        myItem_I = myItem_I + "2;";
                                        adjuster = 1;
                                    }
                                    else if (string.Compare(strItemType, GlobalFile.Language.GetString("*VDFINTEGER"), false) == 0)
                                    {
                                        myItem_I = myItem_I + "3;";
                                        adjuster = 1;
                                    }
                                    else if (string.Compare(strItemType, GlobalFile.Language.GetString("*VDFDINT"), false) == 0)
                                    {
                                        myItem_I = myItem_I + "4;";
                                        adjuster = 2;
                                    }
                                    else if (string.Compare(strItemType, GlobalFile.Language.GetString("*VDFREAL"), false) == 0)
                                    {
                                        myItem_I = myItem_I + "5;";
                                        adjuster = 2;
                                    }
                                    else if (string.Compare(strItemType, GlobalFile.Language.GetString("*VDFSTRING"), false) == 0)
                                    {
                                        myItem_I = myItem_I + "6;";
                                        adjuster = 1;
                                    }
                                    else if (string.Compare(strItemType, GlobalFile.Language.GetString("*VDFWORD"), false) == 0)
                                    {
                                        myItem_I = myItem_I + "7;";
                                        adjuster = 1;
                                    }
                                    // The record ends with the channel and a carriage return, in
                                    // the same format as the list and tree records.
                                    myItem_I = myItem_I + KanalNr + ";";
                                    myItem_I = myItem_I + "\r";
                                }
                            }
                        }
                    }
                    if (myItem_I.Length > 0)
                        dgvResults.DoDragDrop(myItem_I, DragDropEffects.Copy);
                }
            }
            catch (Exception ex)
            {
            }
        }
    }
}
