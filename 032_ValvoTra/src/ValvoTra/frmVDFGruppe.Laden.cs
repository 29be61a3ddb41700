/*
 * Prepares the VDF group editor when the form loads. It translates every caption through the
 * language table, builds the cell styles, and fills the grid's combo columns from string fields.
 * It then sizes both grids to 256 rows, restores the selection from ActualPV, colors the group
 * list, restores saved form state and enables each browser menu item only for configured channel
 * types. Check_4_FB_in_VDF marks which entries of a group belong to function blocks.
 * setGroupColors combines those marks with coupling, mode, reservation and the RDLC address list
 * to color group rows, so the styles and lstRDLC must exist before it runs.
 */
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
	public partial class frmVDFGruppe : Form
	{

		private void frmVDFGruppe_Load(System.Object sender, EventArgs e)
		{
			// Without a given address a zero address is used; its bit count of 0 sends the
			// selection below to group 0 and row 0.
			if (ActualPV is null)
			{
				ActualPV = new PVADR(0, 0, 0, 0, 0);
			}

			try
			{
				GetVDFData();

				// The check box is added before the tlsVDF loop further down, so its key text is
				// translated there along with the other tool strip items.
				chkReserved = new ToolStripCheckBox();
				chkReserved.Text = "*frmVDFGruppe_chkReserved";
				chkReserved.getCheckBox.Click += chkReserved_Click;
				tlsVDF.Items.Add(chkReserved);
				Text = GlobalFile.Language.GetString(Text);
				// Translates captions down to four levels below the form; controls nested deeper
				// keep their key text.
				foreach (Control txtBox in Controls)
				{
					txtBox.Text = GlobalFile.Language.GetString(txtBox.Text);
					foreach (Control tb1 in txtBox.Controls)
					{
						tb1.Text = GlobalFile.Language.GetString(tb1.Text);
						foreach (Control tb2 in tb1.Controls)
						{
							tb2.Text = GlobalFile.Language.GetString(tb2.Text);
							foreach (Control tb3 in tb2.Controls)
							{
								tb3.Text = GlobalFile.Language.GetString(tb3.Text);
								foreach (Control tb4 in tb3.Controls)
									tb4.Text = GlobalFile.Language.GetString(tb4.Text);
							}
						}
					}
				}

				foreach (DataGridViewColumn col in Gruppe_Einzel.Columns)
					col.HeaderCell.Value = GlobalFile.Language.GetString(Conversions.ToString(col.HeaderCell.Value));
				foreach (DataGridViewColumn col in Name_List.Columns)
					col.HeaderCell.Value = GlobalFile.Language.GetString(Conversions.ToString(col.HeaderCell.Value));

				// Separators are skipped in these menus; the tlsVDF and btnImportTexts loops below
				// translate every item without that check.
				foreach (ToolStripItem tb in conMenu.Items)
					if (!(tb is ToolStripSeparator))
						tb.Text = GlobalFile.Language.GetString(tb.Text);

				foreach (ToolStripItem tb in ConMenu2.Items)
					if (!(tb is ToolStripSeparator))
						tb.Text = GlobalFile.Language.GetString(tb.Text);

				foreach (ToolStripItem tb in ImportierenToolStripMenuItem.DropDownItems)
					if (!(tb is ToolStripSeparator))
						tb.Text = GlobalFile.Language.GetString(tb.Text);

				// Any mode above zero opens the form with OK disabled.
				if (m_Mode > 0)
				{
					btnOK.Enabled = false;
				}
				
				foreach (ToolStripItem tb in tlsVDF.Items)
					tb.Text = GlobalFile.Language.GetString(tb.Text);

				foreach (ToolStripItem tb in btnImportTexts.DropDownItems)
					tb.Text = GlobalFile.Language.GetString(tb.Text);

				// setGroupColors reads only BackColor from these styles, so they must be created
				// before it runs.
				Cell_Online1 = new DataGridViewCellStyle();
				Cell_Online1.BackColor = Color.FromArgb(200, 255, 200);
				Cell_Online2 = new DataGridViewCellStyle();
				Cell_Online2.BackColor = Color.FromArgb(255, 255, 200);
				Cell_Online3 = new DataGridViewCellStyle();
				Cell_Online3.BackColor = Color.FromArgb(200, 220, 255);
				Cell_Online4 = new DataGridViewCellStyle();
				Cell_Online4.BackColor = Color.FromArgb(180, 220, 255);
				Cell_VDFSichern = new DataGridViewCellStyle();
				Cell_VDFSichern.BackColor = Color.Red;
				Cell_Remanent1 = new DataGridViewCellStyle();
				Cell_Remanent1.BackColor = Color.FromArgb(150, 180, 255);
				Cell_Remanent2 = new DataGridViewCellStyle();
				Cell_Remanent2.BackColor = Color.FromArgb(180, 200, 255);
				Cell_FB_IN = new DataGridViewCellStyle();
				Cell_FB_IN.BackColor = Color.FromArgb(255, 255, 235, 205);
				Cell_FB_Out = new DataGridViewCellStyle();
				Cell_FB_Out.BackColor = Color.FromArgb(255, 255, 215, 185);
				Cell_Alarms = new DataGridViewCellStyle();
				Cell_Alarms.BackColor = Color.FromArgb(255, 255, 129, 101);
				Cell_Recept = new DataGridViewCellStyle();
				Cell_Recept.BackColor = Color.LightBlue;
				Cell_protocoll = new DataGridViewCellStyle();
				Cell_protocoll.BackColor = Color.FromArgb(255, 200, 200, 255);

				Cell_RDLC = new DataGridViewCellStyle();
				Cell_RDLC.BackColor = Color.FromArgb(255, 80, 80, 255);
				Cell_RDLC.ForeColor = Color.White;

				CreateNameListFromVDF();

				// Entries are compared in setGroupColors as six-digit keys of group and PV, e.g.
				// group 5, PV 12 gives "005012".
				lstRDLC = GlobalFile.Get_RDLC_PV_ADRESSES();

				// The four combo columns are cleared before filling, so their item lists are
				// rebuilt on each load.
				setStringFields();
				((DataGridViewComboBoxColumn)(object)Gruppe_Einzel.Columns[1]).Items.Clear();
				((DataGridViewComboBoxColumn)(object)Gruppe_Einzel.Columns[2]).Items.Clear();
				((DataGridViewComboBoxColumn)(object)Gruppe_Einzel.Columns[7]).Items.Clear();
				((DataGridViewComboBoxColumn)(object)Gruppe_Einzel.Columns[8]).Items.Clear();
				// LBound and UBound are both inclusive, so every element of the field becomes a
				// combo item, empty ones included.
				int varTypeFirst = Information.LBound(VarTyp_Stringfield, 1);
				int varTypeLast = Information.UBound(VarTyp_Stringfield, 1);
				for (int idx = varTypeFirst; idx <= varTypeLast; idx++)
					((DataGridViewComboBoxColumn)(object)Gruppe_Einzel.Columns[1]).Items.Add(VarTyp_Stringfield[idx]);

				int channelFirst = Information.LBound(Kanal_Stringfield, 1);
				int channelLast = Information.UBound(Kanal_Stringfield, 1);
				for (int idx = channelFirst; idx <= channelLast; idx++)
				{
					var channelName = Kanal_Stringfield[idx];
					// Only channel names with text are offered; null or empty entries are skipped.
					if (channelName != null && channelName.Length > 0)
						((DataGridViewComboBoxColumn)(object)Gruppe_Einzel.Columns[2]).Items.Add(channelName);
				}

				int modeFirst = Information.LBound(Modus_Stringfield, 1);
				int modeLast = Information.UBound(Modus_Stringfield, 1);
				for (int idx = modeFirst; idx <= modeLast; idx++)
					((DataGridViewComboBoxColumn)(object)Gruppe_Einzel.Columns[7]).Items.Add(Modus_Stringfield[idx]);

				int intervalFirst = Information.LBound(Intervall_Stringfield, 1);
				int intervalLast = Information.UBound(Intervall_Stringfield, 1);
				for (int idx = intervalFirst; idx <= intervalLast; idx++)
					((DataGridViewComboBoxColumn)(object)Gruppe_Einzel.Columns[8]).Items.Add(Intervall_Stringfield[idx]);

				// Monos Auswahlzelle legt beim ersten Aufklappen den BindingContext des Formulars an, und das setzt die
				// aktuelle Zelle jedes Rasters zurück (ClearBinding): er entsteht hier, bevor die Raster eine haben.
				_ = BindingContext;
				// One row per group and one row per PV, indexes 0 to 255.
				Gruppe_Einzel.RowCount = 256;
				dgvGroups.RowCount = 256;

				for (int idx = 0; idx <= 255; idx++)
				{
					// Row headers are three-digit numbers, e.g. 7 becomes "007".
					string rowHeader = Strings.Format(idx, "000");
					dgvGroups[0, idx].Value = GroupNames_Backup[idx];
					GroupNames_Backup[idx] = GroupNames_Backup[idx];
					Reserved_Backup[idx] = Reserved_Backup[idx];
					dgvGroups.Rows[idx].HeaderCell.Value = rowHeader;
					Gruppe_Einzel.Rows[idx].HeaderCell.Value = rowHeader;
				}

				// The first eight groups are shown in bold.
				for (int idx = 0; idx <= 7; idx++)
					dgvGroups[0, idx].Style.Font = new Font(FontFamily.GenericSansSerif, 10f, FontStyle.Bold, GraphicsUnit.Pixel);

				int grColumn = Name_List.Columns["clmNameList_Gr"].Index;
				int pvColumn = Name_List.Columns["clmNameList_PV"].Index;
				int offsetColumn = Name_List.Columns["clmNameList_Offset"].Index;
				int bitCountColumn = Name_List.Columns["clmNameList_BitAnzahl"].Index;

				// With a bit count above zero, the group and PV of ActualPV are selected and the
				// name list is moved to the matching entry; otherwise group 0 is shown.
				if (ActualPV.BitAnzahl > 0)
				{
					dgvGroups.CurrentCell = dgvGroups[0, ActualPV.GR];
					GruppenChange(ActualPV.GR);
					Gruppe_Einzel.Rows[ActualPV.PV].Selected = true;
					int group = ActualPV.GR;
					int pv = ActualPV.PV;
					// When the offset is a bit index 0–15 that has a bit name, the name list entry
					// must match group, PV and offset; otherwise group and PV are enough. Each
					// NameList entry holds group, PV and offset at indexes 0, 1 and 2.
					if (VDF_Backup[group, pv].Offset >= 0 && VDF_Backup[group, pv].Offset <= 15 && VDF_Backup[group, pv].BitNamen[VDF_Backup[group, pv].Offset] != null && Operators.CompareString(VDF_Backup[group, pv].BitNamen[VDF_Backup[group, pv].Offset], string.Empty, false) != 0)
					{
						if (NameList != null && NameList.Count > 0)
						{
							int first = 0;
							int last = NameList.Count - 1;
							for (int erg = first; erg <= last; erg++)
							{
								if (NameList[erg] != null && NameList[erg].Length >= 3 && NameList[erg][0] == ActualPV.GR && NameList[erg][1] == ActualPV.PV && NameList[erg][2] == ActualPV.Offset)
								{
									// The NameList index is used as the Name_List row index; if
									// that row does not exist the search stops without moving the
									// selection.
									if (Name_List == null || Name_List.RowCount <= erg)
                                        break;
                                    Name_List.CurrentCell = Name_List.Rows[erg].Cells[0];
									break;
								}
							}
						}
					}
					else
					{
						if (NameList != null && NameList.Count > 0)
						{
							int first = 0;
							int last = NameList.Count - 1;
							for (int erg = first; erg <= last; erg++)
							{
								if (NameList[erg] != null && NameList[erg].Length >= 3 && NameList[erg][0] == ActualPV.GR && NameList[erg][1] == ActualPV.PV)
								{
									if (Name_List == null || Name_List.RowCount <= erg)
                                        break;
                                    Name_List.CurrentCell = Name_List.Rows[erg].Cells[0];
									break;
								}
							}
						}
					}
				}
				else
				{
					GruppenChange(0);
				}

				// Runs in both branches; for the zero default address this selects PV row 0.
				Gruppe_Einzel.CurrentCell = Gruppe_Einzel[0, ActualPV.PV];
				Gruppe_Einzel.CurrentCell.Selected = true;

				// Called without an argument, so every group is colored.
				setGroupColors();

				// The initial group selection above is made before this handler is attached here.
				dgvGroups.CurrentCellChanged += dgvGroups_CurrentCellChanged;

				GlobalFile.LoadFormState(this);
				LoadCellWidths();

				// Opens the second tab page directly when requested.
				if (m_openNameList)
				{
					TabControl1.SelectedTab = TabControl1.TabPages[1];
				}

                var hasOpc = false;
                var hasBeckhoff = false;
                var hasCodeSys = false;
                var hasKnx = false;
                var hasSnmp = false;
                var hasBacnet = false;
                var hasOpcUa = false;
                var hasZumtobel = false;
                var hasRdlc = false;

                // Scans channels 0–7; each channel type code sets the flag whose browser menu item
                // it enables, and two codes share the CodeSys flag.
                for (int channel = 0; channel <= 7; channel++)
				{
					short channelType = GlobalFile.glbProject.Kanal[channel, 0];
					if (channelType == 12)
						hasOpc = true;
					else if (channelType == 15)
						hasBeckhoff = true;
					else if (channelType == 41 || channelType == 57)
						hasCodeSys = true;
					else if (channelType == 81)
						hasKnx = true;
					else if (channelType == 87)
						hasSnmp = true;
					else if (channelType == 88)
						hasBacnet = true;
					else if (channelType == 90)
						hasOpcUa = true;
					else if (channelType == 94)
						hasZumtobel = true;
					else if (channelType == 102)
						hasRdlc = true;
				}
				// Only for this server version are channels from 19 up to the channel count minus
				// one scanned as well; channels 8–18 are not scanned by either loop.
				if (GlobalFile.glbProject.CALROZOVersion == CALROZO_Version.CALROZO_DotNet_Server)
				{
					for (int channel = 19; channel <= GlobalFile.GetChannelCount() - 1; channel++)
					{
						var channelType = GlobalFile.glbProject.Kanal[channel, 0];
						if (channelType == 12)
							hasOpc = true;
						else if (channelType == 15)
							hasBeckhoff = true;
						else if (channelType == 41 || channelType == 57)
							hasCodeSys = true;
						else if (channelType == 81)
							hasKnx = true;
						else if (channelType == 87)
							hasSnmp = true;
						else if (channelType == 88)
							hasBacnet = true;
						else if (channelType == 90)
							hasOpcUa = true;
						else if (channelType == 94)
							hasZumtobel = true;
						else if (channelType == 102)
							hasRdlc = true;
					}
				}

				OPCBrowserToolStripMenuItem1.Enabled = hasOpc;
				FrmVDFGruppeOPCUABrowserToolStripMenuItem.Enabled = hasOpcUa;
				CodeSysToolStripMenuItem1.Enabled = hasCodeSys;
				FrmVDFGruppeBeckhofToolStripMenuItem.Enabled = hasBeckhoff;
				FrmVDFGruppeKNXToolStripMenuItem.Enabled = hasKnx;
				FrmVDFGruppeBACnetToolStripMenuItem.Enabled = hasBacnet;
				FrmVDFGruppeSNMPToolStripMenuItem.Enabled = hasSnmp;
				FrmZUMTOBELRESTBToolStripMenuItem.Enabled = hasZumtobel;
				FrmRDLCBrowserToolStripMenuItem.Enabled = hasRdlc;
			}
			catch (Exception ex)
			{
				// An exception skips the rest of the loading, is written to the error log and
				// shown in a message box; the lines after the catch still run.
				ProjectData.SetProjectError(ex);
				var err = ex;
				GlobalFile.WriteToErrorLog(err.ToString());
				Interaction.MsgBox(err.ToString(), MsgBoxStyle.OkOnly);
				ProjectData.ClearProjectError();
			}

			// Cleared whether loading succeeded or not.
			_changeFlag = false;

			Gruppe_Einzel.Focus();
		}

		/// <summary>
		/// Recomputes the FB marks of one group: all 256 entries are reset to 0, then each input
		/// and output parameter of every global function block that lies in this group with Anzahl
		/// above 0 stores the block number in its PV. When Anzahl exceeds 16 and the variable type
		/// is 4, 5 or 6, the next PV is marked too, except at PV 255. Example: a parameter at PV 10
		/// with Anzahl 32 and type 5 marks PVs 10 and 11.
		/// </summary>
		private void Check_4_FB_in_VDF(int gr)
		{
			for (int a = 0; a <= 255; a++)
				VDF_Backup[gr, a].FB = (byte)0;

			if (GlobalFile.GLB_FB_LIST != null && GlobalFile.GLB_FB_LIST.Count > 0)
			{
				foreach (structFB obj in GlobalFile.GLB_FB_LIST)
				{
					var fb = obj;
					int m = 0;
					int f = fb.In_ParameterLength - 1;
					for (int g = m; g <= f; g++)
					{
						if (gr == fb.In_Parameter[g].GR && fb.In_Parameter[g].Anzahl > 0)
						{
							VDF_Backup[gr, fb.In_Parameter[g].PV].FB = (byte)fb.NR;
							if (fb.In_Parameter[g].Anzahl > 16)
							{
								// Subtracting 4 maps variable types 4, 5 and 6 onto cases 0–2; any
								// other type marks only the single PV.
								switch (VDF_Backup[gr, fb.In_Parameter[g].PV].VariablenTyp - (byte)4)
								{
									case 0:
									case 1:
									case 2:
										if (fb.In_Parameter[g].PV + 1 < 256)
											VDF_Backup[gr, fb.In_Parameter[g].PV + 1].FB = (byte)fb.NR;

										break;
								}
							}
						}
					}

					// Output parameters follow the same rule as the input parameters above.
					int n = 0;
					int h = fb.Out_ParameterLength - 1;
					for (int i = n; i <= h; i++)
					{
						if (gr == fb.Out_Parameter[i].GR && fb.Out_Parameter[i].Anzahl > 0)
						{
							VDF_Backup[gr, fb.Out_Parameter[i].PV].FB = (byte)fb.NR;
							if (fb.Out_Parameter[i].Anzahl > 16)
							{
								switch (VDF_Backup[gr, fb.Out_Parameter[i].PV].VariablenTyp - (byte)4)
								{
									case 0:
									case 1:
									case 2:
										if (fb.Out_Parameter[i].PV + 1 < 256)
											VDF_Backup[gr, fb.Out_Parameter[i].PV + 1].FB = (byte)fb.NR;

										break;
								}
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// The default -1 recolors all 256 groups; a number from 0 to 255 recolors that group only,
		/// and any other value changes nothing. Each group starts white, reserved groups turn
		/// violet, and the PV scan then picks a color; later matches overwrite earlier ones unless
		/// a break ends the scan.
		/// </summary>
		private void setGroupColors(int grpNr = -1)
		{
			if (grpNr == -1)
			{
				for (int a = 0; a <= 255; a++)
				{
					dgvGroups[0, a].Style.BackColor = Color.White;

					if (Reserved_Backup[a] == 1)
					{
						dgvGroups[0, a].Style.BackColor = Color.Violet;
						// Reserved groups stay violet and their PVs are not examined, so their FB
						// marks are not recomputed here.
						continue;
					}

					Check_4_FB_in_VDF(a);

					for (int b = 0; b <= 255; b++)
					{
						// The first PV that meets this condition or has an FB mark ends the scan
						// for the group with that color.
						if (VDF_Backup[a, b].Kopplung >= 1 || VDF_Backup[a, b].Kopplung > 18)
						{
							dgvGroups[0, a].Style.BackColor = Cell_Online1.BackColor;
							break;
						}

						if (VDF_Backup[a, b].FB != 0)
						{
							dgvGroups[0, a].Style.BackColor = Cell_FB_Out.BackColor;
							break;
						}

						if (VDF_Backup[a, b].Modus == 3)
						{
							dgvGroups[0, a].Style.BackColor = Color.YellowGreen;
						}

						if (VDF_Backup[a, b].Kopplung == 11)
						{
							dgvGroups[0, a].Style.BackColor = Color.YellowGreen;
						}

						if (VDF_Backup[a, b].Kopplung == 13)
						{
							dgvGroups[0, a].Style.BackColor = Cell_Remanent1.BackColor;
						}

						if (VDF_Backup[a, b].Kopplung == 14)
						{
							dgvGroups[0, a].Style.BackColor = Cell_Online1.BackColor;
						}

						// A group whose PV address appears in lstRDLC takes the RDLC color unless
						// a later PV overwrites it.
						if (lstRDLC != null && lstRDLC.Count > 0)
						{
							string rdlc_string = Strings.Format(a, "000") + Strings.Format(b, "000");
							if (lstRDLC.Contains(rdlc_string))
							{
								dgvGroups[0, a].Style.BackColor = Cell_RDLC.BackColor;
							}
						}
					}
				}
			}
			else if (grpNr >= 0 && grpNr <= 255)
			{
				dgvGroups[0, grpNr].Style.BackColor = Color.White;

				// Here the reserved color does not end the work; the PV scan below can still
				// overwrite it.
				if (Reserved_Backup[grpNr] == 1)
				{
					dgvGroups[0, grpNr].Style.BackColor = Color.Violet;
				}

				Check_4_FB_in_VDF(grpNr);

				for (int a = 0; a <= 255; a++)
				{
					// In the single-group path only coupling values 1–10 end the scan; this path
					// does not consult lstRDLC.
					if (VDF_Backup[grpNr, a].Kopplung >= 1 && VDF_Backup[grpNr, a].Kopplung <= 10)
					{
						dgvGroups[0, grpNr].Style.BackColor = Cell_Online1.BackColor;
						break;
					}

					if (VDF_Backup[grpNr, a].Modus == 3)
					{
						dgvGroups[0, grpNr].Style.BackColor = Color.YellowGreen;
					}

					if (VDF_Backup[grpNr, a].Kopplung == 11)
					{
						dgvGroups[0, grpNr].Style.BackColor = Color.YellowGreen;
					}

					if (VDF_Backup[grpNr, a].Kopplung == 13)
					{
						dgvGroups[0, grpNr].Style.BackColor = Cell_Remanent1.BackColor;
					}

					if (VDF_Backup[grpNr, a].Kopplung == 14)
					{
						dgvGroups[0, grpNr].Style.BackColor = Cell_Online1.BackColor;
					}

					if (VDF_Backup[grpNr, a].FB > 0)
					{
						// Same color value as Cell_FB_Out, set directly.
						dgvGroups[0, grpNr].Style.BackColor = Color.FromArgb(255, 255, 215, 185);
					}
				}
			}
		}
	}
}
