/*
 * Validates edits made in the per-variable grid Gruppe_Einzel (columns 4 to 9) for process
 * variable pv of group gr and writes the results into VDF_Backup[gr, pv]. Input that cannot be
 * used is undone by writing the stored backup value back into the cell. The coupling field
 * Kopplung selects a row of GlobalFile.glbProject.Kanal, and that channel kind changes how ranges,
 * offsets and counts are handled. setDatenbereich, setOffset and setAnzahl finish by calling
 * NamenEinfügen, which regenerates the global name and the 16 bit names. Anzahl holds the count
 * minus one, so a variable spans rows pv to pv + Anzahl.
 */
using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Windows.Forms;

namespace ValvoTra
{
	#pragma warning disable 0105
	#pragma warning restore 0105
	
	public partial class frmVDFGruppe : System.Windows.Forms.Form
	{
		/// <summary>
		/// A text cell accepts an integer from 0 to 32000. A combo cell looks up the selected
		/// item's position in the string list stored in the cell's Tag. A "min-max" entry there
		/// opens a number dialog, and a single number is stored directly. Any exception restores
		/// the cell from the backup.
		/// </summary>
		private void setDatenbereich(int gr, int pv)
		{
			try
			{
			if (Gruppe_Einzel[4, pv] is DataGridViewTextBoxCell)
			{
			// Text that is not numeric makes ToInteger throw, and the outer catch then resets the
			// cell.
			int iWert = Conversions.ToInteger(Gruppe_Einzel[4, pv].Value);
			if (iWert >= 0 & iWert <= 32000)
			{
			VDF_Backup[gr, pv].DatenBereich = Conversions.ToShort(iWert);
			}
			else
			{
			Gruppe_Einzel[4, pv].Value = VDF_Backup[gr, pv].DatenBereich;
			}
			}
			else if (Gruppe_Einzel[4, pv] is DataGridViewComboBoxCell)
			{
				string sWert = ((DataGridViewComboBoxCell)Gruppe_Einzel[4, pv]).Value.ToString();
				int index = ((DataGridViewComboBoxCell)Gruppe_Einzel[4, pv]).Items.IndexOf(sWert);
				// Tag is a list that runs parallel to Items. IndexOf returns -1 when the text is
				// not an item, so the bounds check skips the lookup for that case.
				if (Gruppe_Einzel[4, pv].Tag is System.Collections.Generic.List<string> && ((System.Collections.Generic.List<string>)Gruppe_Einzel[4, pv].Tag).Count > index && index > -1)
				{
					string sDatenbereich = ((System.Collections.Generic.List<string>)Gruppe_Einzel[4, pv].Tag)[index];
					if (sDatenbereich.Contains("-"))
					{
					string[] sValues = sDatenbereich.Split('-');
					if (sValues.Length == 2)
					{
					short iMin;
					short iMax;
					if (short.TryParse(sValues[0], out iMin) && short.TryParse(sValues[1], out iMax))
					{
					// iOffset is subtracted before the dialog opens and added back after it
					// closes, so the dialog shows a local number while the backup keeps the
					// absolute one.
					int iOffset = 0;
					int iDB = VDF_Backup[gr, pv].Kopplung;
					if (iDB > 0)
					{
						iDB = GlobalFile.glbProject.Kanal[iDB - 1, 0];
						int iIndex = 0;

						 // Only channel kinds 74, 105 and 106 shift the range. For any other kind,
						 // the bounds parsed from the range string reach the dialog unchanged.
						 switch(iDB)
						{
							case 74:
								case 105:
								case 106:

								// Example: iMin 4097 gives offset 4096 and index 3, so the dialog
								// minimum is 4097 - 4096 + 3 = 4. If iMin matches none of the
								// listed values, offset and index stay 0 and iMin is unchanged.
								if (iMin == 1025)
								{
									iOffset = 1024;
									iIndex = 8;
								}
								else if (iMin == 2049)
								{
									iOffset = 2048;
									iIndex = 8;
								}
								else if (iMin == 3073)
								{
									iOffset = 3072;
									iIndex = 8;
								}
								else if (iMin == 4097)
								{
									iOffset = 4096;
									iIndex = 3;
								}
								else if (iMin == 5121)
								{
									iOffset = 5120;
									iIndex = 3;
								}
								else if (iMin == 6145)
								{
									iOffset = 6144;
									iIndex = 3;
								}
								else if (iMin == 7169)
								{
									iOffset = 7168;
									iIndex = 4;
								}
								else if (iMin == 8193)
								{
									iOffset = 8192;
									iIndex = 4;
								}
								else if (iMin == 9217)
								{
									iOffset = 9216;
									iIndex = 4;
								}
								else if (iMin == 10241)
								{
									iOffset = 10240;
								}
								else if (iMin == 11265)
								{
									iOffset = 11264;
								}
								iMin = Conversions.ToShort(iMin - iOffset + iIndex);
								iMax = Conversions.ToShort(iMax - iOffset);
								// For these channel kinds, the dialog's upper bound ends up as
								// 255, whatever the range string held.
								iMax = 255;

								break;
						}
					}

					// An item text such as "X 12" splits into a title part and the current value.
					// That value is passed to the dialog as its starting text.
					string[] sText = sWert.Split(' ');

					frmNumberName frmE;

					if (sText.Length == 2)
					{
						frmE = new frmNumberName(sText[0] + " (" + iMin + "-" + iMax + ")", 1, sText[1]);
					}
					else
					{
						frmE = new frmNumberName(sWert + " (" + iMin + "-" + iMax + ")", 1, "");
					}

					// Items whose text starts with "F" raise the count column to at least 2.
					if (sWert.StartsWith("F"))
					{
						if (Operators.ConditionalCompareObjectLess(Gruppe_Einzel[6, pv].Value, 2, false))
						{
							Gruppe_Einzel[6, pv].Value = 2;
						}
					}

					{
						var withBlock = frmE;
						withBlock.SetMinMax(System.Convert.ToInt32(iMin), iMax);
						withBlock.SetWidth(124);
					}

					string sTemp = string.Empty;
					if (frmE.ShowDialog() == DialogResult.OK)
					{
						short wert = Conversions.ToShort(frmE.getValue);
						var istwert = wert.ToString();
						// Example: a range starting at 4097 with an entry of 5 stores 5 + 4096 =
						// 4101. The item label keeps showing 5.
						if (iOffset != 0)
						{
							wert = Conversions.ToShort(wert + iOffset);
						}
						VDF_Backup[gr, pv].DatenBereich = wert;
						var cb = (DataGridViewComboBoxCell)Gruppe_Einzel[4, pv];
						// The item label is rebuilt from the text before its first space plus the
						// entered value, so "X 12" becomes "X 7". A label without a space just
						// gets the value appended.
						if (cb.Items[index].ToString().Contains(" "))
						{
							sTemp = cb.Items[index].ToString().Substring(0, cb.Items[index].ToString().IndexOf(" ")).TrimEnd();
							sTemp = sTemp + " " + istwert;
							cb.Items[index] = sTemp;
						}
						else
						{
							sTemp = Conversions.ToString(cb.Items[index] + " " + istwert);
							cb.Items[index] = sTemp;
						}
						// Commits the pending edit first, so that assigning the relabelled item as
						// the cell value is not overridden by the edit in progress.
						Gruppe_Einzel.EndEdit();
						Gruppe_Einzel[4, pv].Value = sTemp;
						// The follow-on rows pv+1 to pv+Anzahl receive the same item list and
						// selection. Example: count 3 is stored as Anzahl 2, so rows pv+1 and pv+2
						// are updated. Variable type 8 is excluded.
						if (VDF_Backup[dgvGroups.CurrentRow.Index, pv].Anzahl > 0 && VDF_Backup[dgvGroups.CurrentRow.Index, pv].VariablenTyp != 8)
						{
							int PVStart = pv + 1;
							int PVEnde = pv + VDF_Backup[dgvGroups.CurrentRow.Index, pv].Anzahl;
							int i = PVStart;
							while (i <= PVEnde)
							{
								// If there are datagridviewcomboboxcells, then change their choices as well!
								if (Gruppe_Einzel[4, i] is DataGridViewComboBoxCell)
								{
									((DataGridViewComboBoxCell)Gruppe_Einzel[4, i]).Items.Clear();
									((DataGridViewComboBoxCell)Gruppe_Einzel[4, i]).Items.AddRange(((DataGridViewComboBoxCell)Gruppe_Einzel[4, pv]).Items);

									Gruppe_Einzel[4, i].Value = (Gruppe_Einzel[4, pv].Value);
								}
								i = i + 1;
							}
						}
					}

					}
					}
				}
				else
				{
				// TryParse leaves result at 0 on failure. The channel-80 branch below then takes
				// the same path as an entry of 0.
				short result;
				if (short.TryParse(sDatenbereich, out result))
				{
					VDF_Backup[gr, pv].DatenBereich = result;
				}
				int iDB = VDF_Backup[gr, pv].Kopplung;
				if (iDB > 0)
				{
					iDB = GlobalFile.glbProject.Kanal[iDB - 1, 0];
					// For channel kinds 74, 105 and 106, "F" items also raise the count to 2 and
					// rerun setAnzahl.
					switch (iDB)
					{
						case 74:
						case 105:
						case 106:

				if (sWert.StartsWith("F"))
				{
				if (Operators.ConditionalCompareObjectLess(Gruppe_Einzel[6, pv].Value, 2, false))
				{
				Gruppe_Einzel[6, pv].Value = 2;
				}
				setAnzahl(gr, pv);
				}

						break;
						case 80:
							// For channel kind 80, the chosen value sets the mode, the count and
							// the variable type together. 0 or 1 gives count 1 and type 1, and
							// mode 0 only if the mode was 4. 4 or 5 gives mode 4, count 1 and type
							// 1. 32000 gives mode 0, count 2 and type 5.
							VDF_Backup[gr, pv].Offset = 0;
							if (result == 0 | result == 1)
							{
								if (VDF_Backup[gr, pv].Modus == 4)
								{
									VDF_Backup[gr, pv].Modus = 0;
								}
								Gruppe_Einzel[7, pv].Value = Modus_Stringfield[0];
								VDF_Backup[gr, pv].Anzahl = 1;
								Gruppe_Einzel[6, pv].Value = "1";
								VDF_Backup[gr, pv].VariablenTyp = 1;
								Gruppe_Einzel[1, pv].Value = VarTyp_Stringfield[1];
							}
							if (result == 4 | result == 5)
							{
								VDF_Backup[gr, pv].Modus = 4;
								Gruppe_Einzel[7, pv].Value = Modus_Stringfield[4];
								VDF_Backup[gr, pv].Anzahl = 1;
								Gruppe_Einzel[6, pv].Value = "1";
								VDF_Backup[gr, pv].VariablenTyp = 1;
								Gruppe_Einzel[1, pv].Value = VarTyp_Stringfield[1];
							}
							if (result == 32000)
							{
								VDF_Backup[gr, pv].Modus = 0;
								Gruppe_Einzel[7, pv].Value = Modus_Stringfield[0];
								VDF_Backup[gr, pv].Anzahl = 2;
								Gruppe_Einzel[6, pv].Value = "2";
								VDF_Backup[gr, pv].VariablenTyp = 5;
								Gruppe_Einzel[1, pv].Value = VarTyp_Stringfield[5];
							}
							// The count cell and Anzahl were both set to the same number above, so
							// setAnzahl sees a count lower than Anzahl + 1. Example: cell "1" with
							// Anzahl 1 resets row pv+1 before the count is normalised.
							setAnzahl(gr, pv);
							break;
					}
				}
					// The same item index is used to read a type from column 1's Tag list and a
					// maximum count from column 6's Tag list. If column 6 has no Tag, the count is
					// parsed from column 1's entry instead. Failed casts or out-of-range indices
					// are swallowed.
					try
					{
					short index1 = 0;
					string sVarType = "";
					if (Gruppe_Einzel[1, pv].Tag != null)
					{
					sVarType = ((System.Collections.Generic.List<string>)Gruppe_Einzel[1, pv].Tag)[index];
					short.TryParse(sVarType, out index1);
					}
					if (Gruppe_Einzel[6, pv].Tag != null)
					{
							sVarType = ((System.Collections.Generic.List<string>)Gruppe_Einzel[6, pv].Tag)[index];
					}
					short MaxAnzahl;
					// Copies the data range to the next MaxAnzahl - 1 rows. Example: MaxAnzahl 4
					// copies it to rows pv+1 to pv+3. Type 8 skips the copy.
					if (short.TryParse(sVarType, out MaxAnzahl) && MaxAnzahl > 1 && index1 != 8)
					{
						int PVStart = 1;
						int PVEnde = MaxAnzahl - 1;
						int i = PVStart;
						while (i <= PVEnde)
						{
							VDF_Backup[gr, pv + i].DatenBereich = VDF_Backup[gr, pv].DatenBereich;
							i = i + 1;
						}
					}
					}
					catch (Exception ex)
					{
					ProjectData.SetProjectError(ex);
					Exception ex2 = ex;
					ProjectData.ClearProjectError();
					}
				}
				}
			}
				// This flag is set on every path through the method that does not throw, including
				// the text-cell path.
				WarDatenbereichAuswahl = true;
				NamenEinfügen(gr, pv);
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception objErr = ex;
				// Puts the last accepted data range back into the cell when any step above fails.
				Gruppe_Einzel[4, pv].Value = VDF_Backup[gr, pv].DatenBereich;
				ProjectData.ClearProjectError();
			}
		}
		/// <summary>
		/// Regenerates names only when VarWiz_CreateGlobalnames is set. It first builds the name
		/// for the whole variable, then one name for each of bits 0 to 15 from
		/// GlobalFile.sMakeInfoFromPV. Names beginning with sAutoPrefix count as generated and are
		/// replaced. Other names are replaced only if VarWiz_OverwriteGlobalnames is set.
		/// Exceptions are swallowed.
		/// </summary>
		private void NamenEinfügen(int GR, int PV)
		{
			try
			{
			string sAutoPrefix = Conversions.ToString(Strings.Chr(160)) + "%";
			bool bRegister = GlobalFile.VarWiz_RegisterPlaceholder;
			string sGN;
			if (GlobalFile.VarWiz_CreateGlobalnames)
			{
				int w_Index = 0;
				PVADR PVAdress = new PVADR(GR, PV + w_Index, 0, 16, 0);
				sGN = "";
				sGN = GlobalFile.sMakeInfoFromPV(PVAdress, ref VDF_Backup);
				if (sGN != "")
				{
					if (VDF_Backup[GR, PV + w_Index].GlobalName.Length > 0)
					{
						if (bRegister)
						{
							// A name that is no longer than the prefix itself is left alone in
							// register mode.
							if (VDF_Backup[GR, PV + w_Index].GlobalName.Length > sAutoPrefix.Length)
							{
								if (Strings.Left(VDF_Backup[GR, PV + w_Index].GlobalName, sAutoPrefix.Length) == sAutoPrefix)
								{
									VDF_Backup[GR, PV + w_Index].GlobalName = sAutoPrefix + sGN;
								}
								else if (GlobalFile.VarWiz_OverwriteGlobalnames)
								{
									VDF_Backup[GR, PV + w_Index].GlobalName = sAutoPrefix + sGN;
								}
							}
						}
						else if (GlobalFile.VarWiz_OverwriteGlobalnames)
						{
							VDF_Backup[GR, PV + w_Index].GlobalName = sGN;
						}
					}
					else
					{
						// An empty global name outside register mode is filled only when
						// overwriting is enabled. Empty bit names below are filled regardless.
						if (bRegister)
						{
							VDF_Backup[GR, PV + w_Index].GlobalName = sAutoPrefix + sGN;
						}
						else if (GlobalFile.VarWiz_OverwriteGlobalnames)
						{
							VDF_Backup[GR, PV + w_Index].GlobalName = sGN;
						}
					}
					// Only the variable's own name is shown in column 0. Bit names stay in the
					// backup.
					Gruppe_Einzel[0, PV].Value = VDF_Backup[GR, PV + w_Index].GlobalName;
				}

				// The address is switched to a single bit, and Offset then steps through bit
				// positions 0 to 15. BitNamen therefore needs at least 16 entries.
				PVAdress.BitAnzahl = 1;
				int iBitCounter = 0;
				do
				{
					PVAdress.Offset = Conversions.ToShort(iBitCounter);
					sGN = GlobalFile.sMakeInfoFromPV(PVAdress, ref VDF_Backup);
					if (sGN != "")
					{
						if (VDF_Backup[GR, PV + w_Index].BitNamen[iBitCounter].Length > 0)
						{
							if (bRegister)
							{
								if (VDF_Backup[GR, PV + w_Index].BitNamen[iBitCounter].Length > sAutoPrefix.Length)
								{
									if (Strings.Left(VDF_Backup[GR, PV + w_Index].BitNamen[iBitCounter], sAutoPrefix.Length) == sAutoPrefix)
									{
										VDF_Backup[GR, PV + w_Index].BitNamen[iBitCounter] = sAutoPrefix + sGN;
									}
									else if (GlobalFile.VarWiz_OverwriteGlobalnames)
									{
										VDF_Backup[GR, PV + w_Index].BitNamen[iBitCounter] = sAutoPrefix + sGN;
									}
								}
							}
							else if (GlobalFile.VarWiz_OverwriteGlobalnames)
							{
								VDF_Backup[GR, PV + w_Index].BitNamen[iBitCounter] = sGN;
							}
						}
						else
						{
							if (bRegister)
							{
								VDF_Backup[GR, PV + w_Index].BitNamen[iBitCounter] = sAutoPrefix + sGN;
							}
							else
							{
								VDF_Backup[GR, PV + w_Index].BitNamen[iBitCounter] = sGN;
							}
						}
					}
					iBitCounter = iBitCounter + 1;
				} while (!(iBitCounter > 15));
			}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception exc = ex;
				ProjectData.ClearProjectError();
			}
		} // NamenEinfügen
		/// <summary>
		/// Accepts a decimal offset. Failing that, it strips a leading "0x", "0X" or "&amp;" and
		/// parses the remainder as hex. Example: "0x1F" and "1F" both become 31. Values from 0 to
		/// 32000 are stored. Anything else redisplays the stored offset. NamenEinfügen runs
		/// afterwards in every case.
		/// </summary>
		private void setOffset(int gr, int pv)
		{
			try
			{
			string strOffset;
			if (Gruppe_Einzel[5, pv].Value != null)
			{
				strOffset = Gruppe_Einzel[5, pv].Value.ToString();
			}
			else
			{
				strOffset = "0";
			}
			int iTemp = 0;
			bool okInt = false;
			var blHexwert = false;
			if (strOffset is object && strOffset != string.Empty)
			{
				if (int.TryParse(strOffset, out iTemp))
				{
					okInt = true;
				}
				else
				{
					if (strOffset.StartsWith("0x"))
					{
						strOffset = strOffset.Replace("0x", string.Empty);
					}
					else if (strOffset.StartsWith("0X"))
					{
						strOffset = strOffset.Replace("0X", string.Empty);
					}
					else if (strOffset.StartsWith("&"))
					{
						strOffset = strOffset.Replace("&", string.Empty);
					}
					else if (strOffset.StartsWith("&H"))
					{
						strOffset = strOffset.Replace("&H", string.Empty);
					}
					else if (strOffset.StartsWith("&h"))
					{
						strOffset = strOffset.Replace("&h", string.Empty);
					}

					if (int.TryParse(strOffset, System.Globalization.NumberStyles.HexNumber, Application.CurrentCulture, out iTemp))
					{
						okInt = true;
						blHexwert = true;
					}

				}
			}

			if (okInt && iTemp >= 0 & iTemp <= 32000)
			{
			VDF_Backup[gr, pv].Offset = Conversions.ToShort(iTemp);
			if (VDF_Backup[gr, pv].Kopplung > 0 & VDF_Backup[gr, pv].Kopplung < 9)
			{
			// Channel kinds 34, 38 and 55 display the offset as hex: 31 is shown as "0x1F". For
			// other kinds, a value typed in hex is shown as decimal and a decimal entry is left as
			// typed.
			switch (GlobalFile.glbProject.Kanal[VDF_Backup[gr, pv].Kopplung - 1, 0])
			{
							case 34:
							case 38:
							case 55:

				Gruppe_Einzel[5, pv].Value = "0x" + Conversion.Hex(iTemp);
				break;
							default:
				if (blHexwert)
				{
				Gruppe_Einzel[5, pv].Value = iTemp;
				}

				break;
						}
			}
			else
			{
			if (blHexwert)
			{
			Gruppe_Einzel[5, pv].Value = iTemp;
			}
			}
			}
			else
			{
			if (VDF_Backup[gr, pv].Kopplung > 0 & VDF_Backup[gr, pv].Kopplung < 9)
			{
			switch (GlobalFile.glbProject.Kanal[VDF_Backup[gr, pv].Kopplung - 1, 0])
			{
							case 34:
							case 38:
							case 55:
				Gruppe_Einzel[5, pv].Value = "0x" + Conversion.Hex(VDF_Backup[gr, pv].Offset);
				break;
							default:
				Gruppe_Einzel[5, pv].Value = VDF_Backup[gr, pv].Offset;
				break;
						}
			}
			else
			{
			Gruppe_Einzel[5, pv].Value = VDF_Backup[gr, pv].Offset;
			}
			}
			}
			catch (Exception ex)
			{
			ProjectData.SetProjectError(ex);
			Exception ex2 = ex;
			// The restore in the catch applies hex display for any coupling above 0 except 13. The
			// normal path only does so for couplings 1 to 8.
			if (VDF_Backup[gr, pv].Kopplung > 0 & VDF_Backup[gr, pv].Kopplung != 13)
			{
			switch (GlobalFile.glbProject.Kanal[VDF_Backup[gr, pv].Kopplung - 1, 0])
			{
							case 34:
							case 38:
							case 55:
				Gruppe_Einzel[5, pv].Value = "0x" + Conversion.Hex(VDF_Backup[gr, pv].Offset);
				break;
							default:
				Gruppe_Einzel[5, pv].Value = VDF_Backup[gr, pv].Offset;
				break;
						}
			}
			else
			{
			Gruppe_Einzel[5, pv].Value = VDF_Backup[gr, pv].Offset;
			}
			ProjectData.ClearProjectError();
			}
			NamenEinfügen(gr, pv);
		}
		/// <summary>
		/// Keeps the count column (column 6) and Anzahl, which holds count - 1, in step. When the
		/// count shrinks, it resets the rows that are no longer used. When it grows,
		/// CheckFollowingPVAddresses checks the rows that are needed. The count is then limited
		/// through GetMaxAnzahl and channel-kind caps. An empty or non-positive entry restores the
		/// stored count.
		/// </summary>
		private void setAnzahl(int gr, int pv)
		{
			string strWert = Conversions.ToString(Gruppe_Einzel[6, pv].Value);
			if (string.IsNullOrEmpty(strWert))
			{
			Gruppe_Einzel[6, pv].Value = VDF_Backup[gr, pv].Anzahl + 1;
				return;
			}

			// Dialog-Funktion für Variablenlängen
			switch (VDF_Backup[gr, pv].VariablenTyp)
			{
			// For these variable types, the count is stored directly without any address checks.
			// An entry of 0 is stored as 0, just like an entry of 1.
			case 8:
			case 9:
			case 12:
			case 13:
			case 14:
			case 15:
			case 16:
			case 17:
			case 18:
				int value;
				try
				{
					value = Conversions.ToInteger(strWert);
				}
				catch (InvalidCastException)
				{
					Gruppe_Einzel[6, pv].Value = VDF_Backup[gr, pv].Anzahl + 1;
					return;
				}
				if (value > 0)
				{
					value = value - 1;
				}
				VDF_Backup[gr, pv].Anzahl = Conversions.ToShort(value);
				ColorizeGroup();
				return;
			// Types 10 and 11, and any type not listed, fall through to the general path below.
			case 10:
			case 11:
				break;
			}

			int Maximal;
			if (!int.TryParse(strWert, out Maximal))
			{
			// Non-numeric text asks CheckFollowingPVAddresses about all rows up to 256 and uses
			// its result as the count.
			Maximal = CheckFollowingPVAddresses(System.Convert.ToByte(pv), 256 - pv);
			}

			if (Maximal > 0)
			{
			if (VDF_Backup[gr, pv].Kopplung != 0)
			{
			int iKopplung = VDF_Backup[gr, pv].Kopplung;
			// Channel kind 13 with a data range below 10001 rounds odd counts up. Example: 3
			// becomes 4.
			if (iKopplung > 0 & iKopplung < 10 && GlobalFile.glbProject.Kanal[iKopplung - 1, 0] == 13 && VDF_Backup[gr, pv].DatenBereich < 10001 && Maximal % 2 != 0)
			{
				Maximal = Maximal + 1;
				Gruppe_Einzel[6, pv].Value = Maximal;
			}
			}

		// Überprüft den vorhanden Adressraum
			if (Maximal < VDF_Backup[gr, pv].Anzahl + 1)
			{
				// Example: a count going from 5 (Anzahl 4) to 2 resets rows pv+2 to pv+4. Rows at
				// or beyond 256 are skipped.
				int PVStart = pv + Maximal;
				int PVEnde = pv + VDF_Backup[gr, pv].Anzahl;
				int w_index = PVStart;
				while (w_index <= PVEnde)
				{
					if (w_index < 256)
					{
						resetPV(gr, w_index, false);
					}

					w_index = w_index + 1;
				}
			}
			else if (Maximal > VDF_Backup[gr, pv].Anzahl + 1)
			{
		// War vorher die Variable eine Adressbereich, so
		// muss evtl. der Wert begrenzt werden
			if (Maximal > 256 - pv)
			{
				Maximal = 256 - pv;
			}

			if (VDF_Backup[gr, pv].Kopplung > 0 & VDF_Backup[gr, pv].Kopplung < 10)
			{
			switch (GlobalFile.glbProject.Kanal[VDF_Backup[gr, pv].Kopplung - 1, 0])
			{
						case 13:
			// Bei Adressbereichen aber ok.
					if (VDF_Backup[gr, pv].DatenBereich < 10001)
					{
						CheckFollowingPVAddresses(System.Convert.ToByte(pv), Maximal);
					}
					else
					{
						int wCounter = Maximal;
						if (wCounter > 128)
						{
							wCounter = 128;
						}
						// Channel kind 13 with a data range of 10001 or above checks at most 128 /
						// 16 rows. Math.Round rounds half to even, so 40 gives 2.5, which becomes
						// 2. The result is never below 1.
						wCounter = System.Convert.ToInt32(Math.Round((double)wCounter / 16));
						if (wCounter < 1)
						{
							wCounter = 1;
						}
						CheckFollowingPVAddresses(System.Convert.ToByte(pv), wCounter);
					}

					break;
						default:
					int mvalue = CheckFollowingPVAddresses(System.Convert.ToByte(pv), Maximal);
					if (mvalue < Maximal)
					{
						Maximal = mvalue;
					}

					break;
					}
			}
			else
			{
			int mvalue = CheckFollowingPVAddresses(System.Convert.ToByte(pv), Maximal);
			if (mvalue < Maximal)
			{
			Maximal = mvalue;
			}
			}
			}
			else
			{
			// An unchanged count returns here, so GetMaxAnzahl, ColorizeGroup and NamenEinfügen
			// are not run.
			return;
			}

		// Anzahl auf gültige Werte einschränken
			Maximal = GlobalFile.GetMaxAnzahl(Maximal, VDF_Backup[gr, pv].Kopplung, VDF_Backup[gr, pv].DatenBereich);

			if (VDF_Backup[gr, pv].Kopplung > 0 & VDF_Backup[gr, pv].Kopplung < 10)
			{
			switch (GlobalFile.glbProject.Kanal[VDF_Backup[gr, pv].Kopplung - 1, 0])
			{
						case 13:
			// Variablen, die mit word-weise gelsen/geschrieben werden schränken stark ein!

					if (VDF_Backup[gr, pv].DatenBereich < 10001)
					{
						if (Maximal > 32)
						{
							Maximal = 32;
						}
					}
					else
					{
						if (Maximal > 128)
						{
							Maximal = 128;
						}

						// For this channel kind, the stored count becomes the entry divided by 16.
						// Example: 100 is first capped to nothing (it is under 128), then 100 / 16
						// = 6.25, which rounds to 6.
						Maximal = System.Convert.ToInt32(Math.Round((double)Maximal / 16));
						if (Maximal < 1)
						{
							Maximal = 1;
						}
					}

					break;
					}
			}

			Gruppe_Einzel[6, pv].Value = Maximal;
			// Anzahl stores one less than the number shown in the cell.
			VDF_Backup[gr, pv].Anzahl = Conversions.ToShort(Maximal - 1);

			if (MultiPVEnabled)
			{
				setMultiPV(pv, Maximal);
			}

			// For the variable type at position 6 of the type list, empty names in the follow-on
			// rows are filled with two quote characters, so those rows are not left unnamed.
			if (Operators.ConditionalCompareObjectEqual(Gruppe_Einzel[1, pv].Value, VarTyp_Stringfield[6], false))
			{
				int iStart = pv + 1;
				int iEnde = System.Convert.ToInt32(Math.Round(pv + Microsoft.VisualBasic.Conversion.Val(Gruppe_Einzel[6, pv].Value) - 1));
				int iCounter = iStart;
				while (iCounter <= iEnde)
				{
				if (Gruppe_Einzel[0, iCounter].Value == null || Operators.ConditionalCompareObjectEqual(Gruppe_Einzel[0, iCounter].Value, string.Empty, false))
				{
					Gruppe_Einzel[0, iCounter].Value = "\"\"";
					VDF_Backup[gr, iCounter].GlobalName = "\"\"";
				}

				iCounter = iCounter + 1;
				}
			}

			NamenEinfügen(gr, pv);
			ColorizeGroup();
		}
		else
		{
			Gruppe_Einzel[6, pv].Value = VDF_Backup[gr, pv].Anzahl + 1;
		}
		}
		private void setModus(int gr, int pv)
		{
			string sValue = Gruppe_Einzel[7, pv].Value.ToString();
			// Mode text is mapped to its position in Modus_Stringfield. Text that matches no entry
			// leaves Modus unchanged.
			if (sValue == Modus_Stringfield[0]) VDF_Backup[gr, pv].Modus = 0;
			else if (sValue == Modus_Stringfield[1])
				VDF_Backup[gr, pv].Modus = 1;
			else if (sValue == Modus_Stringfield[2])
				VDF_Backup[gr, pv].Modus = 2;
			else if (sValue == Modus_Stringfield[3])
			{
				VDF_Backup[gr, pv].Modus = 3; // Adressbereich 
				// Choosing mode 3 also forces the coupling to 12.
				VDF_Backup[gr, pv].Kopplung = 12;
			}
			else if (sValue == Modus_Stringfield[4])
				VDF_Backup[gr, pv].Modus = 4;
			else if (sValue == Modus_Stringfield[5])
				VDF_Backup[gr, pv].Modus = 5;
			else if (sValue == Modus_Stringfield[6])
				VDF_Backup[gr, pv].Modus = 6;
			else if (sValue == Modus_Stringfield[7])
				VDF_Backup[gr, pv].Modus = 7;
			else if (sValue == Modus_Stringfield[8])
				VDF_Backup[gr, pv].Modus = 8;
		}
		private void setIntervall(int gr, int pv)
		{
			string sValue = Gruppe_Einzel[8, pv].Value.ToString();
			// Interval text is mapped to its position 0 to 9 in Intervall_Stringfield. Text that
			// matches no entry leaves Intervall unchanged.
			if (sValue == Intervall_Stringfield[0])
			{
				VDF_Backup[gr, pv].Intervall = 0;
			}
			else if (sValue == Intervall_Stringfield[1])
			{
				VDF_Backup[gr, pv].Intervall = 1;
			}
			else if (sValue == Intervall_Stringfield[2])
			{
				VDF_Backup[gr, pv].Intervall = 2;
			}
			else if (sValue == Intervall_Stringfield[3])
			{
				VDF_Backup[gr, pv].Intervall = 3;
			}
			else if (sValue == Intervall_Stringfield[4])
			{
				VDF_Backup[gr, pv].Intervall = 4;
			}
			else if (sValue == Intervall_Stringfield[5])
			{
				VDF_Backup[gr, pv].Intervall = 5;
			}
			else if (sValue == Intervall_Stringfield[6])
			{
				VDF_Backup[gr, pv].Intervall = 6;
			}
			else if (sValue == Intervall_Stringfield[7])
			{
				VDF_Backup[gr, pv].Intervall = 7;
			}
			else if (sValue == Intervall_Stringfield[8])
			{
				VDF_Backup[gr, pv].Intervall = 8;
			}
			else if (sValue == Intervall_Stringfield[9])
			{
				VDF_Backup[gr, pv].Intervall = 9;
			}

		}
		private void setVorgabe(int gr, int pv)
		{
			int iTemp;
			// An integer within the short range is stored. An integer outside that range puts the
			// stored default back into the cell.
			if (int.TryParse(Conversions.ToString(Gruppe_Einzel[9, pv].Value), out iTemp))
			{
				
					if (iTemp >= short.MinValue && iTemp <= short.MaxValue)
					{
						VDF_Backup[gr, pv].Vorgabe = Conversions.ToShort(iTemp);
					}
					else
					{
						Gruppe_Einzel[9, pv].Value = VDF_Backup[gr, pv].Vorgabe;
					}
					

			}
			else
			{
				try
				{
					// Text that is not a number is packed into one value from its first two
					// character codes. Example: "AB" gives 65 * 256 + 66 = 16706. "A" is padded
					// with a space and gives 65 * 256 + 32 = 16672. Failures are swallowed and
					// leave Vorgabe unchanged.
					var sVorgabe = Gruppe_Einzel[9, pv].Value.ToString().PadRight(2);
					var iHigh = Strings.Asc(sVorgabe.Substring(0, 1));
					var iLow = Strings.Asc(sVorgabe.Substring(1, 1));
					iHigh = iHigh * 256;
					iHigh = iHigh + iLow;
					VDF_Backup[gr, pv].Vorgabe = Conversions.ToShort(System.Convert.ToInt32(Math.Round(Conversion.Val("&h" + Conversion.Hex(iHigh)))));
					
				}
				catch (Exception ex)
				{
					ProjectData.SetProjectError(ex);
					var exc = ex;
					ProjectData.ClearProjectError();
				}
			}
		}
		private void setZNr(int gr, int pv)
		{

		}
		private void setRem(int gr, int pv)
		{
		}
		/// <summary>
		/// Loads group nr from the project file into the group row currently selected in dgvGroups.
		/// FillGruppe then refills the grid for that same row, so the two calls must use the same
		/// index.
		/// </summary>
		private void importGroup(string projectPath, int nr)
		{
			getGroup(projectPath, nr, dgvGroups.CurrentCell.RowIndex);
			FillGruppe(dgvGroups.CurrentCell.RowIndex);
		}
	}
}
