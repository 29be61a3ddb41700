/*
 * Connects to an OPC server by its ProgID, lists its items and reads a fixed set of properties for
 * each one into an ItemStruc. The results come back in a SortedList keyed by item ID. GetItemList
 * does all the work: it connects, tries flat, branch and leaf browsing in turn, and keeps the
 * longest list. It then queries each item's available properties and reads them one at a time.
 * Progress is shown in the passed form's title bar, and most errors are either shown in message
 * boxes or swallowed so the scan continues.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections;
using OPC.Data;
using OPC.Data.Interface;

namespace ValvoTra
{

	internal static class OPC_ITEM_Browser
	{
		/// <summary>
		/// GetItemList fills this from OPC property IDs: 1 to ValueType, 2 to Value, 3 to Quality,
		/// 4 to TimeStamp, 5 to AccessRights, 6 to ScanRate and 101 to Description. Description
		/// also receives exception text when a conversion fails.
		/// </summary>
		public struct ItemStruc
		{
			public string ItemID;
			public int ValueType;
			public string Value;
			public int AccessRights;
			public string Description;
			public System.DateTime TimeStamp;
			public double ScanRate;
			public int Quality;
		}

		public static SortedList GetItemList(string ServerProgID, System.Windows.Forms.Form frm)
		{
			OpcServer OPCServer = default(OpcServer);
			ArrayList ItemList = default(ArrayList),OPCFlatList = default(ArrayList),OPCLeafList = default(ArrayList);
			object propValue = null;
			SortedList SetValues = default(SortedList);
			SortedList SList = new SortedList();

			try {
				try {
					frm.Text = "connect 2 " + ServerProgID;
					OPCServer = new OpcServer();
					OPCServer.Connect(ServerProgID);
					System.Threading.Thread.Sleep(500);
				} catch (Exception ex) {
					Interaction.MsgBox("Error Connect to OPC-Server \r\n" + ServerProgID, MsgBoxStyle.OkOnly, null);
					// SetValues is never assigned, so a failed connect returns null rather than an
					// empty list.
					return SetValues;
				}

				int X = 0;
				int Y = 0;
				int Z = 0;
				// This one-element array is reused for every GetItemProperties call, and its slot
				// is overwritten for each property.
				int[] propertyIDs = new int[1];

				try {
					frm.Text ="browsing items on " + ServerProgID;
					OPCServer.Browse(OPCBROWSETYPE.OPC_FLAT,out ItemList);

				} catch (Exception ex) {

				}

				// The branch and leaf browses run only when the previous result is null, so at
				// most one of X, Y and Z becomes nonzero.
				if (ItemList is null) {
					try {
						OPCServer.Browse(OPCBROWSETYPE.OPC_BRANCH,out OPCFlatList);
					} catch (Exception ex) {
					}

					if (OPCFlatList is null) {
						try {
							OPCServer.Browse(OPCBROWSETYPE.OPC_LEAF,out OPCLeafList);
						} catch (Exception ex) {
						}
						if (OPCLeafList is not null) {
							Z = OPCLeafList.Count;
						}
					} else {
						Y = OPCFlatList.Count;
					}

				} else {
					X = ItemList.Count;
				}

				ArrayList browserList;
				// Picks the list with the largest count, and ties go to the later list. For
				// example, X=0, Y=0, Z=0 selects OPCLeafList, which may be null; Count then throws
				// into the outer catch.
				if (X > Y) {
					if (X > Z) {
						browserList = ItemList;
					} else {
						browserList = OPCLeafList;
					}

				} else if (Y > Z) {
					browserList = OPCFlatList;
				} else {
					browserList = OPCLeafList;
				}

				int firstIndex = 0;
				int lastIndex = browserList.Count - 1;
				for (int index = firstIndex; index <= lastIndex; index++) {
					object ItemID = browserList[index];
					// The title is refreshed only at index 0, 50, 100 and so on, and shows the
					// current item ID.
					if (index % 50 == 0)
						frm.Text = Conversions.ToString(Operators.AddObject("scanning " + ServerProgID + " .... " + index + " of " + browserList.Count + "  ", ItemID));

					OPCProperty[] oPCProperties;
					OPCServer.QueryAvailableProperties(Conversions.ToString(ItemID),out oPCProperties);

					// Items whose property query yields null are left out of the result.
					if (oPCProperties is not null) {
						ItemStruc ItemValue = default(ItemStruc);
						ItemValue.ItemID = Conversions.ToString(ItemID);
						ItemValue.Description = "";

						OPCProperty[] properties = oPCProperties;
						for (int x = 0; x < properties.Length; x++) {
							OPCProperty OPCProperty = properties[x];
							propertyIDs[0] = OPCProperty.PropertyID;
							switch (OPCProperty.PropertyID) {
								case 1:
								case 2:
								case 3:
								case 4:
								case 5:
								case 6:
								case 101: {
										try {
											OPCPropertyData[] propValues;
											propValue = null;
											OPCServer.GetItemProperties(Conversions.ToString(ItemID),propertyIDs,out propValues);
											// propValue is reset per property, so when a read fails
											// or returns no data, the field below is skipped.
											if (propValues is not null && (propValues[0].Error == 0) && propValues[0].Data is not null)
												propValue = propValues[0].Data.ToString();
										} catch (Exception ex) {
											string text = ex.ToString();
										}
										break;
									}
							}

							// A property that was not read leaves the item's field empty.
							if (propValue is null)
								continue;

							try {
								// Each value arrives as a string. A failed conversion stores the
								// exception text in Description, so Description ends up holding
								// whichever write came last in the server's property order.
								switch (OPCProperty.PropertyID) {
									case 1: {
											try {
												ItemValue.ValueType = Convert.ToInt32(propValue);
											} catch (Exception ex) {
												ItemValue.Description = ex.ToString();
											}
											break;
										}

									case 2: {
											try {
												ItemValue.Value = propValue.ToString();
											} catch (Exception ex) {
												ItemValue.Description = ex.ToString();
											}
											break;
										}

									case 3: {
											try {
												ItemValue.Quality = Conversions.ToInteger(propValue.ToString());
											} catch (Exception ex) {
												ItemValue.Description = ex.ToString();
											}
											break;
										}

									case 4: {
											try {
												ItemValue.TimeStamp = Convert.ToDateTime(propValue);
											} catch (Exception ex) {
												ItemValue.Description = ex.ToString();
											}
											break;
										}

									case 5: {
											try {
												ItemValue.AccessRights = Convert.ToInt32(propValue);
											} catch (Exception ex) {
												ItemValue.Description = ex.ToString();
											}
											break;
										}

									case 6: {
											try {
												ItemValue.ScanRate = Convert.ToDouble(propValue);
											} catch (Exception ex) {
												ItemValue.Description = ex.ToString();
											}
											break;
										}

									case 101: {
											try {
												ItemValue.Description = propValue.ToString();
											} catch (Exception ex) {
												ItemValue.Description = ex.ToString();
											}
											break;
										}
								}
							} catch (Exception ex) {
								ItemValue.Description = ex.ToString();
							}
						}

						// When the server reports the same ID twice, only the first ItemStruc is
						// kept.
						if (SList.ContainsKey(ItemValue.ItemID) == false) {
							SList.Add(ItemValue.ItemID, ItemValue);
						}
					}
				}
				OPCServer.Disconnect();
				OPCServer = null;

			} catch (Exception ex) {
				// Items read before the failure stay in SList and are still returned after the
				// disconnect attempt.
				Interaction.MsgBox("Error browsing IOPC ITEM List\r\n" + ex.ToString(), MsgBoxStyle.OkOnly, null);
				try {
					if (OPCServer is not null) {
						OPCServer.Disconnect();
						OPCServer = null;
					}
				} catch (Exception ex2) {
				}
			}
			return SList;
		}

	}

}
