/*
 * Lists the symbols of a TwinCAT PLC reached over ADS in a ListView and lets the user drag
 * selected symbols out as semicolon-separated insert lines. Load reads server, port and alias for
 * channel KanalNr from the project. The designer-enabled timer then runs HoleItems once, and
 * Button1 or Enter in TextBox1 runs it again, optionally filtered. HoleItems writes localized type
 * names, bracketed prefixes and word counts into the rows, and ListView1_MouseDown parses exactly
 * those texts back, so both methods must stay in step.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TwinCAT.Ads;

namespace ValvoTra
{
	[Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
	public partial class frmBeckHoff_TwinCat_ITEM_LIST : System.Windows.Forms.Form
	{
		
		private System.Windows.Forms.ListView m_Listview;
		
		private bool m_GlobalNamenÜberschreiben;
		
		private bool m_GlobalNamenGenerieren;
		
		private bool m_Changed;
		
		
		private int m_Kanalnr;		
		

		/// <summary>
		/// Turning checkboxes off hides the invert checkbox and allows multi-select, which the drag
		/// in ListView1_MouseDown needs since it does nothing while checkboxes are on; setting true
		/// restores neither.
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
		
		public frmBeckHoff_TwinCat_ITEM_LIST()
		{
			Load += frmOPC_ITEM_LIST_Load;
			InitializeComponent();
		}
		
		
		/// <summary>
		/// One-based channel number; Load indexes the project arrays with KanalNr - 1, so it must
		/// be at least 1 before the form loads, and it is also written into every dragged line.
		/// </summary>
		public int KanalNr {
			get { return m_Kanalnr; }
			set { m_Kanalnr = value; }
		}

		
		/// <summary>
		/// Filled only by btnOK_Click with the form's own ListView, so a caller reads the chosen
		/// rows from here after the form closes.
		/// </summary>
		public System.Windows.Forms.ListView Liste {
			get { return m_Listview; }
			set { m_Listview = value; }
		}
		
		
		public bool GlobalNamenÜberschreiben {
			get { return m_GlobalNamenÜberschreiben; }
			set { m_GlobalNamenÜberschreiben = value; }
		}
		
		
		/// <summary>
		/// Switching this off also switches GlobalNamenÜberschreiben off; the reverse is not
		/// enforced, as that flag has its own plain setter.
		/// </summary>
		public bool GlobalNamenGenerieren {
			get { return m_GlobalNamenGenerieren; }
			set {
				m_GlobalNamenGenerieren = value;
				if (!value)
				{
					GlobalNamenÜberschreiben = false;
				}
			}
		}
		
		
		public bool Changed {
			get { return m_Changed; }
			set { m_Changed = value; }
		}
		
		
		/// <summary>
		/// Hands the live ListView to the caller and sets Changed; the designer gives this button
		/// DialogResult.OK.
		/// </summary>
		private void btnOK_Click(System.Object sender, System.EventArgs e)
		{
			Liste = ListView1;
			Changed = true;
			Close();
		}

		/// <summary>
		/// Connection data for the current channel, set in Load; HoleItems may replace an empty
		/// port with a default and keeps that change for later scans.
		/// </summary>
		string ServerName = "";
		string PortName = "";
		string ChannelAliasName = "";
		
		private void frmOPC_ITEM_LIST_Load(System.Object sender, System.EventArgs e)
		{

			GlobalFile.SetLanguageInForm(this);
			Text = GlobalFile.Language.GetString(Text);
			// Column order is name, type, description, count; HoleItems adds subitems in this
			// order and later resizes columns 0 and 2.
			ListView1.Columns.AddRange(new[] {new ColumnHeader(), new ColumnHeader(), new ColumnHeader(), new ColumnHeader()});
			var column1 = ListView1.Columns[0];
			column1.Text = GlobalFile.Language.GetString("*ITEMNAME");
			column1.Width = 300;
			var column_2 = ListView1.Columns[1];
			column_2.Text = GlobalFile.Language.GetString("*VarType");
			column_2.Width = 120;
			var column_3 = ListView1.Columns[2];
			column_3.Text = GlobalFile.Language.GetString("*ItemDescription");
			column_3.Width = 200;
			var column_4 = ListView1.Columns[3];
			column_4.Text = GlobalFile.Language.GetString("*frmVDFGruppe_Anzahl");
			column_4.Width = 80;
			column_4.TextAlign = HorizontalAlignment.Right;

			// Project arrays are zero-based while KanalNr is one-based; a null alias becomes empty
			// so later string building and Length checks work.
			ServerName = GlobalFile.glbProject.RemoteName[KanalNr - 1].Trim();
			PortName = GlobalFile.glbProject.RemotePort[KanalNr - 1].Trim();
			ChannelAliasName = GlobalFile.glbProject.Channel_Alias_Names[KanalNr - 1];
			if (ChannelAliasName==null) {
				ChannelAliasName = "";
			}
			Text = ChannelAliasName + "  " + ServerName + " " + PortName;
		}
		
		private void Button1_Click(object sender, System.EventArgs e)
		{
			HoleItems();
		}



		/// <summary>
		/// An empty stMatch accepts every symbol; otherwise a symbol is kept when stMatch occurs,
		/// ignoring case, in its name or its comment.
		/// </summary>
		public void HoleItems(string stMatch="")
		{
			int maxItemLen = 0;
			int maxDescriptionLen = 0;
			int stringLen = 0;

			//die Liste füllen
			UseWaitCursor = true;
			ListView1.Items.Clear();

			try
			{
			// With neither server nor port configured the scan falls back to port 801, and the
			// empty server name later selects the port-only Connect.
			if ((ServerName == "") && (PortName == ""))
			{
				PortName = "801";

			}
			if ((PortName != "") )
			{

				if (ChannelAliasName.Length > 0)
				{
					Text = "scanning " + ChannelAliasName + "  " + ServerName + " " + PortName + " ... ";
				}
				else
				{
					Text = "scanning " + ServerName + " " + PortName + " ... ";
				}


				// On a failed connect the message is shown, the client disposed and the method
				// returns with the list left cleared.
				TcAdsClient oTcAdsClient = null;
				try{
					oTcAdsClient = new TcAdsClient();
					if (ServerName != ""){
						oTcAdsClient.Connect(ServerName,Conversions.ToInteger(PortName));
					}
					else{
						oTcAdsClient.Connect(Conversions.ToInteger(PortName));
					}
				}
				catch(Exception ex){
					Interaction.MsgBox("error connecting..\r\n" + ex.ToString(),MsgBoxStyle.OkOnly);
					if (oTcAdsClient != null) { oTcAdsClient.Dispose(); }
					UseWaitCursor = false;
					return;
				 };

			 // Indices 0 to 8 equal the type codes ListView1_MouseDown emits; entry 8 is a fixed
			 // literal because MouseDown compares against that same literal.
			 string[] vartypeLang = new string[9];
			        vartypeLang[0] = GlobalFile.Language.GetString("*VDFAbsolut");
					vartypeLang[1] = GlobalFile.Language.GetString("*VDFBOOLEAN");
					vartypeLang[2] = GlobalFile.Language.GetString("*VDFByte");
					vartypeLang[3] = GlobalFile.Language.GetString("*VDFINTEGER");
					vartypeLang[4] = GlobalFile.Language.GetString("*VDFDINT");
					vartypeLang[5] = GlobalFile.Language.GetString("*VDFREAL");
					vartypeLang[6] = GlobalFile.Language.GetString("*VDFSTRING");
					vartypeLang[7] = GlobalFile.Language.GetString("*VDFWORD");
					vartypeLang[8] = "ARRAY OF INTEGER";



											try{

										var oTcAdsSymbolInfoLoader = oTcAdsClient.CreateSymbolInfoLoader();

										// Walks the symbol chain through NextSymbol until it
										// yields null.
										for( TwinCAT.Ads.TcAdsSymbolInfo oTcAdsSymbolInfo = oTcAdsSymbolInfoLoader.GetFirstSymbol(true); oTcAdsSymbolInfo != null; oTcAdsSymbolInfo = oTcAdsSymbolInfo.NextSymbol  ) {
		   
												string stComment=oTcAdsSymbolInfo.Comment;


                                      var accept = false;
												if (stMatch.Length==0) {
													accept=true;
												}
												else
												{

													// InStr returns a one-based position, or 0 when not
													// found, so > 0 means contained.
													if (Strings.InStr(oTcAdsSymbolInfo.Name.ToLower(), stMatch.ToLower()) > 0)
													{
														accept = true;
													}
												
                                                    if ((accept==false) && (stComment.Length > 0)) {
														if (Strings.InStr(stComment.ToLower(), stMatch.ToLower()) > 0)
													{
														accept = true;
													}

													}

												}



												if (accept) { 
												var item = ListView1.Items.Add(oTcAdsSymbolInfo.Name, 0);
                                                if (oTcAdsSymbolInfo.Name.Length > maxItemLen)
                                                {
                                                    maxItemLen = oTcAdsSymbolInfo.Name.Length;
                                                }

												// Line breaks and tabs are flattened so each
												// description stays on one row.
												if (stComment.Length > 0) {
												stComment = stComment.Replace("\r", " ");
												stComment = stComment.Replace("\n", " ");
												stComment = stComment.Replace("\t", "    ");
												}
												
												string stType = oTcAdsSymbolInfo.Type;
												if (stType == "BOOL")
												{
													item.SubItems.Add(vartypeLang[1]);
												}
												else if (stType == "BYTE")
												{
													item.SubItems.Add(vartypeLang[2]);
												}
												else if (stType == "INT" | stType == "INT16")
												{
													item.SubItems.Add(vartypeLang[3]);
												}
												else if (stType == "UINT16" | stType == "WORD")
												{
													item.SubItems.Add(vartypeLang[7]);
												}
												else if (stType == "DINT" | stType == "DWORD" | stType == "INT32")
												{
													item.SubItems.Add(vartypeLang[4]);
												}
												else if (stType == "UDINT" | stType == "DT" | stType == "TIME" | stType == "DATE" | stType == "TOD")
												{
													stComment = "[" + oTcAdsSymbolInfo.Type + "]" + stComment;
													item.SubItems.Add(vartypeLang[4]);
												}
												else if (stType == "REAL")
												{
													item.SubItems.Add(vartypeLang[5]);
												}
												else if (Operators.CompareString(Strings.Left(oTcAdsSymbolInfo.Type, 6), "STRING", false) == 0)
												{
													string st = Strings.Mid(oTcAdsSymbolInfo.Type, 8, oTcAdsSymbolInfo.Type.Length - 8);

													if (Conversions.ToDouble(st) > 0)
													{
														try
														{
															stringLen = Conversions.ToInteger(st);
														}
														catch (Exception)
														{
														 }
													 }


													item.SubItems.Add(vartypeLang[6]);
													stComment = "[" + stringLen.ToString() + "]" + stComment;
												}

												else if ((Strings.Left(oTcAdsSymbolInfo.Type, 5) == "ARRAY"))
												{
													string stV = vartypeLang[0];

													if (Strings.InStr(1, oTcAdsSymbolInfo.Type, " OF INT", Microsoft.VisualBasic.CompareMethod.Binary) > 0 | Strings.InStr(1, oTcAdsSymbolInfo.Type, " OF BYTE", Microsoft.VisualBasic.CompareMethod.Binary) > 0 | Strings.InStr(1, oTcAdsSymbolInfo.Type, " OF UINT", Microsoft.VisualBasic.CompareMethod.Binary) > 0 | Strings.InStr(1, oTcAdsSymbolInfo.Type, " OF WORD", Microsoft.VisualBasic.CompareMethod.Binary) > 0)
													{
														stV = vartypeLang[8];
													}


													item.SubItems.Add(stV);
												}


												else
												{
													item.SubItems.Add(vartypeLang[0]);

													stComment = "[" + oTcAdsSymbolInfo.Type + "]" + stComment;
												}

												// Measured after the prefixes are added, so the
												// description column fits the longest text as
												// displayed.
												if (stComment.Length > maxDescriptionLen)
												{
													maxDescriptionLen = stComment.Length;
												}
												item.SubItems.Add(stComment);


												// Word count from Size in bytes, halved and rounded
												// up with a minimum of 1: Size 1 gives 0.5, raised
												// to 1; Size 5 gives 2.5, and as integer 5/2 is 2,
												// the value becomes 6/2.0 = 3; Size 4 stays 2.
												double siz = oTcAdsSymbolInfo.Size / 2.0;

												if (siz < 1.0)
												{
													siz = 1.0;										
												}

												if (oTcAdsSymbolInfo.Size / 2 != siz)
												{
													siz = (oTcAdsSymbolInfo.Size + 1) / 2.0;
												}



												// ListView1_MouseDown reads this column as the
												// element count for ARRAY OF INTEGER rows.
												item.SubItems.Add(siz.ToString());

												}
											        
										}

										oTcAdsClient.Dispose();
										oTcAdsClient = null;
											}
										catch (TwinCAT.Ads.AdsErrorException ex){

											Interaction.MsgBox("ADS Error TwinCAT Code:\r\n\r\n0x" + Conversion.Hex((int)ex.ErrorCode) + " " + ex.ErrorCode.ToString(), MsgBoxStyle.OkOnly);
											try
											{
												if (oTcAdsClient != null) { oTcAdsClient.Dispose(); }
											}
											catch (System.Exception)
											{
											}
											oTcAdsClient = null;
											this.UseWaitCursor = false;
											return;
										}

										catch (System.Exception ex)
										{

											Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly);

											

												try
												{
													if (oTcAdsClient != null) { oTcAdsClient.Dispose(); }
													oTcAdsClient = null;
												}
												catch (System.Exception)
												{
												}
											this.UseWaitCursor = false;
											return;
										}




							// id toggles 1, 0, 1, so rows alternate green and yellow.
							int id=0;
							foreach (ListViewItem item in this.ListView1.Items)
							{
								 id+=1;
								if (id==1){
									item.BackColor=Color.FromArgb(200,255,200);
								}
								else
								{
							    item.BackColor=Color.FromArgb(255,255,200);
								id=0;
								}

								
								}

							// Font size times character count serves as a rough width; a longest
							// description of at most one character hides column 2 by giving it
							// width 0.
							ListView1.Columns[0].Width = (int)System.Math.Round((maxItemLen + 2) * ListView1.Font.Size);
							if (maxDescriptionLen > 1)
							{
								ListView1.Columns[2].Width = (int)System.Math.Round((maxDescriptionLen + 2) * ListView1.Font.Size);
							}
							else
							{
								//keine Beschreibung
								ListView1.Columns[2].Width = 0;
							}
							Text = ListView1.Items.Count +  " items for " + ServerName;
						}

			else{
			Text = "no items for " + ServerName + " ....";
			}
			}
			catch(Exception ex){
			Interaction.MsgBox( "Error itemlist \r\n" + ex.ToString(),MsgBoxStyle.OkOnly);
			}

			UseWaitCursor = false;
		}

		private void btnClose_Click(System.Object sender, System.EventArgs e)
		{
			Close();
		}

		/// <summary>
		/// Disabling first makes the timer load the list only once.
		/// </summary>
		private void Timer1_Tick(System.Object sender, System.EventArgs e)
		{
			Timer1.Enabled = false;
            HoleItems();
            
		}

		/// <summary>
		/// Every toggle of the checkbox, on or off, inverts the check state of every row.
		/// </summary>
		private void CheckBox1_CheckedChanged(System.Object sender, System.EventArgs e)
		{
                    if (ListView1.Items.Count < 1)
                    {
                        return;
                    }
                    
					
					for (int i = 0, loopTo = ListView1.Items.Count - 1; i <= loopTo; i++)
					{
						ListView1.Items[i].Checked = !ListView1.Items[i].Checked;
					}
		}

		/// <summary>
		/// Builds one line per selected row,
		/// "VDF_INSERT;TWINCAT;name;code;0;0;0;0;count;0;1;KanalNr;" ending in a carriage return,
		/// and starts a copy drag with the whole text; nothing happens while checkboxes are on or
		/// nothing is selected.
		/// </summary>
		private void ListView1_MouseDown(System.Object sender, MouseEventArgs e)
		{
			if (ListView1.CheckBoxes)
			{
				return;
			}

			string stBuffer = "";
			int iCount = 0;

			ListView.SelectedIndexCollection selectedIndexCollection = ListView1.SelectedIndices;
			for (int i = 0, loopTo = selectedIndexCollection.Count - 1; i <= loopTo; i++)
			{
				ListViewItem listViewItem = ListView1.Items[selectedIndexCollection[i]];

				stBuffer = stBuffer + "VDF_INSERT;";

				//file type
				stBuffer = stBuffer + "TWINCAT;";

				//path
				stBuffer = stBuffer + listViewItem.SubItems[0].Text + ";";

				string stComment = "";
				try
				{
					stComment = listViewItem.SubItems[2].Text;
					if (stComment == null)
					{
						stComment = "";
					}
				}
				catch (System.Exception)
				{
				}


				//type

				string stVar = listViewItem.SubItems[1].Text;
				// The type code is recovered by comparing the displayed text with the same
				// localized strings HoleItems used, so both must come from the same language
				// table.
				if (stVar == GlobalFile.Language.GetString("*VDFAbsolut")){
				    stBuffer = stBuffer + "0;";
					iCount=1;
				}
				else if (stVar == GlobalFile.Language.GetString("*VDFBOOLEAN")){
				stBuffer = stBuffer + "1;";
				iCount=1;
				}
				
				else if (stVar == GlobalFile.Language.GetString("*VDFByte")){
				    stBuffer = stBuffer + "2;";
				    iCount = 1;
				}
				else if (stVar == GlobalFile.Language.GetString("*VDFINTEGER")){
				    stBuffer = stBuffer + "3;";
				    iCount = 1;
				}
				else if (stVar == GlobalFile.Language.GetString("*VDFDINT")){
				    // DINT and REAL count as 2, BOOL, BYTE, INT, WORD and Absolut as 1.
				    stBuffer = stBuffer + "4;";
				    iCount = 2;
				}
				else if (stVar == GlobalFile.Language.GetString("*VDFREAL")){
				    stBuffer = stBuffer + "5;";
				    iCount = 2;
				}
				else if (stVar == GlobalFile.Language.GetString("*VDFSTRING")){
				    stBuffer = stBuffer + "6;";
				    iCount = 1;
					// The count comes from the first bracketed number in the description:
					// "[80]Name" gives p1 = 1, p2 = 4 and Mid(2, 2) = "80", so iCount is 80; if
					// parsing fails it stays 1.
					try
					{
						if (stComment.Length > 0)
						{
							int p1 = Strings.InStr(1, stComment, "[", Microsoft.VisualBasic.CompareMethod.Binary);
							int p2 = Strings.InStr(p1 + 1, stComment, "]", Microsoft.VisualBasic.CompareMethod.Binary);
							if (p2 > p1 & p1 > 0){
								string stC = Strings.Mid(stComment, p1 + 1, p2 - p1 - 1);
                                iCount = Conversions.ToInteger(stC);
                            }
						}
					}
					catch (System.Exception)
					{
					}
					
				}
				else if (stVar == GlobalFile.Language.GetString("*VDFWORD")){
				    stBuffer = stBuffer + "7;";
				    iCount = 1;
				}
				
				else if (stVar == "ARRAY OF INTEGER"){
				    // The count comes from column 3, e.g. "3" for a symbol of 6 bytes; if
				    // conversion fails it stays 1.
				    stBuffer = stBuffer + "8;";
				    iCount = 1;
					try
					{
						string stAnz = "";
						stAnz = listViewItem.SubItems[3].Text;
						if (stAnz == null)
						{
							stAnz = "1";
						}
                        iCount = Conversions.ToInteger(stAnz);
                    }
					catch (System.Exception)
					{
					}
				}

				// Fixed fields follow the type code: four zeros, the count, a zero and a one, then
				// the channel number.
				stBuffer = stBuffer + "0;";
				stBuffer = stBuffer + "0;";
				stBuffer = stBuffer + "0;";
				stBuffer = stBuffer + "0;";

				stBuffer = stBuffer + iCount + ";";

				stBuffer = stBuffer + "0;";

				stBuffer = stBuffer + "1;";

				//kanalnr
				stBuffer = stBuffer + KanalNr + ";";


				//zeilenende

				stBuffer = stBuffer + "\r";
			}


			if (stBuffer.Length > 0)
			{
				ListView1.DoDragDrop(stBuffer, DragDropEffects.Copy);
			}
			return;
		}


		private void Button3_Click(System.Object sender, System.EventArgs e)
		{
		}


		/// <summary>
		/// Only Enter starts a filtered scan; other keys just edit the text.
		/// </summary>
		private void TextBox1_KeyPress(System.Object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			if (e.KeyChar == Strings.ChrW(13))
			{
				var stMatch = TextBox1.Text;
				HoleItems(stMatch);
			}
		}

		private void TextBox1_TextChanged(System.Object sender, System.EventArgs e)
		{
		}
		
		private void ListView1_SelectedIndexChanged(System.Object sender, System.EventArgs e)
		{
		}

	}
}
