/*
 * Loads one group of VDF process-variable definitions from a project's side files into the
 * in-memory VDF_Backup table. It also resets process-variable rows in the grid and in that table,
 * and handles two cell-button actions that open child dialogs. getGroup reads the fixed-layout
 * VDF_GRUP and VDF_Glox files for a source group into a target group slot. It then lets
 * GetGlobalNames override names from a UTF-16 text file, fills an empty group name and reads the
 * reserved flag from CkGrp. Gruppe_Einzel and VDF_Backup are shared state that these methods keep
 * in step, with setGroupColors refreshing colors after import and reset.
 */
using System;
using System.Data;
using System.IO;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using FB_Interfaces;
using System.Linq;

namespace ValvoTra
{
    public partial class frmVDFGruppe : Form
    {
        /// <summary>
        /// Copies source group srcGroupNr from the project files into slot tarGroupNr of
        /// VDF_Backup, GroupNames_Backup and Reserved_Backup.
        /// </summary>
        private void getGroup(string projectPath, int srcGroupNr, int tarGroupNr)
        {
            string path = System.IO.Path.GetDirectoryName(projectPath);
            string filenameWE = System.IO.Path.GetFileNameWithoutExtension(projectPath);
            // The side files sit in a folder named after the project file, beside it: a project
            // file Plant.xyz in folder D gives folder D/Plant.
            path = System.IO.Path.Combine(path, filenameWE);
            string glox = Path.Combine(path, "VDF_Glox");
            string grup = Path.Combine(path, "VDF_GRUP");
            string name_Grp = Path.Combine(path, "VDF_Name");
            string CkGrp = Path.Combine(path, "CkGrp");
            string globalNameFileName = Path.Combine(path, "VDF_Globalnamen.txt");
		    try {
		        // The non-short-circuit & checks both files. Import runs only when both exist;
		        // otherwise control goes straight to setting _changeFlag.
		        if (File.Exists(glox) & File.Exists(grup)) {
			        FileStream msr_FS = new FileStream(grup, FileMode.Open, FileAccess.Read);
			        FileStream glo_FS = new FileStream(glox, FileMode.Open, FileAccess.Read);
			        // Each group takes 0x1B00 bytes in VDF_GRUP. The first 0xC00 bytes hold 256
			        // names of 12 bytes each (256*12 = 0xC00), and the field tables start after
			        // them. For group 2 this is 2*0x1B00 + 0xC00 = 0x4200.
			        int iOffset = srcGroupNr * 0x1B00 + 0xC00;
		            // auslesen von GRUP-Datei
			        byte[] bArray = new byte[(int)msr_FS.Length + 1];
			        msr_FS.Read(bArray, 0, (int)msr_FS.Length);
			        msr_FS.Close();
		            // auslesen GLOX-Datei
			        byte[] bArray1 = new byte[(int)glo_FS.Length + 1];
			        glo_FS.Read(bArray1, 0, (int)glo_FS.Length);
			        glo_FS.Close();
			        int i = 0;
			        do {
				        VDF_Backup[tarGroupNr, i].GlobalName = "";
				        // VDF_Glox holds 256 names of 48 bytes per group (256*48 = 0x3000). For
				        // group 1 and PV 5 the name starts at 12288 + 240 = 12528.
				        long startIndex = srcGroupNr * 0x3000L + i * 48;
				        VDF_Backup[tarGroupNr, i].GlobalName = Strings.Trim(System.Text.Encoding.Default.GetString(bArray1, (int)startIndex, 48));
				        // The full name is the trimmed 48-byte VDF_Glox part followed by the
				        // trimmed 12-byte VDF_GRUP part.
				        VDF_Backup[tarGroupNr, i].GlobalName += Strings.Trim(System.Text.Encoding.Default.GetString(bArray, srcGroupNr * 0x1B00 + i * 12, 12));
				        // Each field is a table of 256 entries from iOffset. One-byte fields are
				        // at 0x000, 0x100, 0x200, 0x600, 0x700 and 0x800. Two-byte fields use
				        // 512-byte tables indexed by i*2, with byte pairs combined by
				        // GlobalFile.B2I.
				        VDF_Backup[tarGroupNr, i].VariablenTyp = bArray[i + iOffset];
				        VDF_Backup[tarGroupNr, i].Kopplung = bArray[i + 0x100 + iOffset];
				        VDF_Backup[tarGroupNr, i].StationsNR = bArray[i + 0x200 + iOffset];
				        VDF_Backup[tarGroupNr, i].DatenBereich = (GlobalFile.B2I(bArray[i + 0x300 + iOffset], bArray[i * 2 + 0xB00 + iOffset + 1]));
				        VDF_Backup[tarGroupNr, i].Offset = (GlobalFile.B2I(bArray[i * 2 + 0x400 + iOffset], bArray[i * 2 + 0x400 + iOffset + 1]));
				        VDF_Backup[tarGroupNr, i].Anzahl = bArray[i + 0x400 + 0x200 + iOffset];
				        // Type 8 replaces the one-byte count with a two-byte value from the table
				        // at 0xD00.
				        switch (VDF_Backup[tarGroupNr, i].VariablenTyp) {
					        case 8:
						        VDF_Backup[tarGroupNr, i].Anzahl = (GlobalFile.B2I(bArray[i * 2 + 0xD00 + iOffset], bArray[i * 2 + 0xD00 + iOffset + 1]));
						        break;
				        }
				        VDF_Backup[tarGroupNr, i].Modus = bArray[i + 0x700 + iOffset];
				        VDF_Backup[tarGroupNr, i].Intervall = bArray[i + 0x800 + iOffset];
				        VDF_Backup[tarGroupNr, i].Vorgabe = (GlobalFile.B2I(bArray[i * 2 + 0x900 + iOffset], bArray[i * 2 + 1 + 0x900 + iOffset]));
				        // The current value starts out equal to the stored default.
				        VDF_Backup[tarGroupNr, i].Wert = VDF_Backup[tarGroupNr, i].Vorgabe;
				        i += 1;
			        } while (i <= 255);

					// Runs after the binary loop, so names listed in VDF_Globalnamen.txt override
					// the fixed-width ones; PVs not listed keep their binary names.
					GetGlobalNames(globalNameFileName, srcGroupNr, tarGroupNr);

			        // Group name
                    if (GroupNames_Backup[tarGroupNr] == null || string.Compare(GroupNames_Backup[tarGroupNr].Trim(), string.Empty, false) == 0)
                    {
				        // Import from VDF_Name
				        string grpName = "";
                        // A non-blank existing group name is kept. Otherwise the name comes from
                        // VDF_Gruppennamen.txt if present, else from VDF_Name.
                        string Path_Gruppennamen = Path.Combine(path, "VDF_Gruppennamen.txt");
				        if (File.Exists(Path_Gruppennamen)) {
				            // Read Group name from VDF_Gruppennamen.txt
					        msr_FS = new FileStream(Path_Gruppennamen, FileMode.Open, FileAccess.Read);
                            bArray = new byte[msr_FS.Length - 1 + 1];
					        msr_FS.Read(bArray, 0, bArray.Length);
					        msr_FS.Close();
					        // The text is UTF-16. Splitting on '\r' leaves a leading '\n' on later
					        // lines, which Int32.TryParse skips as leading whitespace. The split
					        // limit of 2 keeps any colons inside the name, and the first matching
					        // line wins.
					        string result = System.Text.Encoding.Unicode.GetString(bArray);
					        foreach (string line in result.Split('\r'))
					        {
					            // File format: [GroupNr]:[GroupName]
					            string[] split = line.Split(new char[] { ':' }, 2);
					            int nr;
					            if (split.Length == 2 && Int32.TryParse(split[0], out nr) && nr <= 255 && nr >= 0 && nr == srcGroupNr)
					            {
					                grpName = split[1];
					                break;
					            }
					        }
					    } else if (File.Exists(name_Grp)) {
						    // Read Group name from VDF_Name
						    msr_FS = new FileStream(name_Grp, FileMode.Open, FileAccess.Read);
						    bArray = new byte[msr_FS.Length - 1 + 1];
						    msr_FS.Read(bArray, 0, bArray.Length);
						    msr_FS.Close();
						    // VDF_Name uses fixed 60-byte records. Group 3 reads bytes 180–239 and
						    // needs a file of at least 240 bytes; a shorter file leaves the name
						    // empty.
						    if (bArray.Length >= (srcGroupNr * 60 + 60)) {
							    grpName = System.Text.Encoding.Default.GetString(bArray, srcGroupNr * 60, 60);
						    }
					    }
					    // Stored trimmed and shown in column 0 of the target row of dgvGroups.
					    GroupNames_Backup[tarGroupNr] = grpName.Trim();
                        dgvGroups[0, tarGroupNr].Value = GroupNames_Backup[tarGroupNr];
				    }

			        // CkGrp, Reserved
					if (File.Exists(CkGrp)) {
						msr_FS = new FileStream(CkGrp, FileMode.Open, FileAccess.Read);
						bArray = new byte[msr_FS.Length - 1 + 1];
						msr_FS.Read(bArray, 0, bArray.Length);
						msr_FS.Close();
                        // One bit per group: group 13 gives byte 1, bit 5. The integer division
                        // happens before the decimal conversion, so Floor changes nothing.
                        int arrayIndex = Convert.ToInt32(Math.Floor(new decimal(srcGroupNr / 8)));
                        int bitIndex = srcGroupNr % 8;
                        // The result sets both the backup flag and the checkbox. When CkGrp is
                        // missing, both keep their previous state.
                        if (GlobalFile.IsBit16(bArray[arrayIndex], (byte)bitIndex))
                        {
                            Reserved_Backup[tarGroupNr] = 1;
                            chkReserved.getCheckBox.Checked = true;
						} else                    
						{
                            Reserved_Backup[tarGroupNr] = 0;
						    chkReserved.getCheckBox.Checked = false;
						}
					}
					setGroupColors(tarGroupNr);
		        }
		        // Set whenever no exception occurs, even if the files were missing and nothing was
		        // imported.
		        _changeFlag = true;
		    } catch (Exception ex) {
		        // Whatever was read before the exception stays in VDF_Backup; the full exception
		        // text is logged and shown.
		        GlobalFile.WriteToErrorLog(ex.ToString());
		        Interaction.MsgBox(ex.ToString());
            }
        }

        /// <summary>
        /// Applies name overrides for one group. Lines have the form Group:PV:Bit:Name, where bit
        /// -1 names the PV itself and bits 0–15 name single bits.
        /// </summary>
        private void GetGlobalNames(string path, int srcGroupNr, int tarGroupNr)
        {
            if (srcGroupNr < 0 || srcGroupNr > 256) return;
            if (tarGroupNr < 0 || tarGroupNr > 256) return;
            if (!File.Exists(path)) return;
            try
            {
                FileStream msr_FS = new FileStream(path, FileMode.Open, FileAccess.Read);
                byte[] bArray = new byte[(int)msr_FS.Length - 1 + 1];
                msr_FS.Read(bArray, 0, bArray.Length);
                msr_FS.Close();
                msr_FS.Dispose();
                msr_FS = null;
                // The file is decoded as UTF-16 and split on '\r', the same way as the group-name
                // file.
                string result = System.Text.Encoding.Unicode.GetString(bArray);
                foreach (string line in result.Split('\r'))
                {
                    // File format GlobalNameIndex:PVNr:BitNr:GlobalName
                    var splitIndex1 = 0;
                    var splitIndex2 = 0;
                    var splitIndex3 = 0;
                    int pvNr;
                    int bitNr;
	                string bitname = "";
                    // Strings.InStr returns 1-based positions, or 0 when not found. A line counts
                    // only if it has at least three colons in order.
                    var splitIndex = Strings.InStr(1, line, ":");
                    if (splitIndex > 0) splitIndex2 = Strings.InStr(splitIndex + 1, line, ":");
                    if (splitIndex2 > 0) splitIndex3 = Strings.InStr(splitIndex2 + 1, line, ":");
                    if (splitIndex > 0 && splitIndex2 > splitIndex && splitIndex3 > splitIndex2)
                    {
                        var splitIndexString = "";
                        // For "4:12:3:Valve open" the parts are 4, 12 and 3, and the name is
                        // "Valve open".
                        splitIndexString = Strings.Left(line, splitIndex - 1);
                        // A part that does not parse leaves its variable at 0.
                        Int32.TryParse(splitIndexString, out splitIndex1);
                        splitIndexString = Strings.Mid(line, splitIndex + 1, splitIndex2 - splitIndex- 1);
                        Int32.TryParse(splitIndexString, out pvNr);
                        splitIndexString = Strings.Mid(line, splitIndex2 + 1, splitIndex3 - splitIndex2 - 1);
                        Int32.TryParse(splitIndexString, out bitNr);
	                    // Takes everything after the third colon, so the name itself may contain
	                    // colons.
	                    bitname = Strings.Right(line, line.Length - splitIndex3);
                        // Only lines for srcGroupNr with PV 0–255 and bit -1 to 15 are applied.
                        // Later lines for the same PV and bit overwrite earlier ones.
                        if (splitIndex1 < 256 && pvNr < 256 && bitNr <= 15 && splitIndex1 >= 0 && pvNr >= 0 && bitNr >= -1 && splitIndex1 == srcGroupNr)
                        {
                            // Bit -1 sets the PV's own name; 0–15 set that entry of BitNamen.
                            switch (bitNr) {
	                            case -1:
		                            VDF_Backup[tarGroupNr, pvNr].GlobalName = bitname;
		                            break;
                                case Int32 n when n >= 0 && n <= 15:
                                    VDF_Backup[tarGroupNr, pvNr].BitNamen[bitNr] = bitname;
		                            break;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.ToString());
            }
        }

        /// <summary>
        /// Returns process variable pv of group gr, and the rows it spans, to defaults in both the
        /// grid and VDF_Backup. resetPVNames decides whether names are cleared too.
        /// </summary>
        private void resetPV(int gr, int pv, bool resetPVNames = true )
        {
            if (Gruppe_Einzel.Rows[pv] == null) return;
            // The span must be read here, because the loop zeroes Anzahl on the first row. For pv
            // 10 with Anzahl 3, rows 10–13 are reset; for pv 254 with Anzahl 5, the range stops at
            // row 255.
            int anzahl = VDF_Backup[gr, pv].Anzahl + 1;
            int lastRow = pv + anzahl - 1;
            if (lastRow > 255) lastRow = 255;
            switch (VDF_Backup[gr, pv].VariablenTyp)
            {
                // These types reset only their own row; types 10, 11 and any unlisted type use the
                // computed span.
                case 8: case 9:
                case 12: case 13: case 14: case 15: case 16: case 17: case 18:
                    lastRow = pv;
                    break;
                case 10: break;
                case 11: break;
            }
            for (int i = pv; i <= lastRow; i++)
            {
                // delete the cells in the VDF DB Table
                DataGridViewCellCollection cells = Gruppe_Einzel.Rows[i].Cells;
                // With resetPVNames false, the name column and the stored global and bit names are
                // kept.
                if (resetPVNames)
                {
                    cells[0].Value = string.Empty;
                }
                cells[1].Value = VarTyp_Stringfield[0];
                cells[2].Value = Kanal_Stringfield[0];
                cells[3].Value = 0;
                cells[4].Value = 0;
                // Column 4 is put back to a plain text cell if another cell type was placed there.
                if ((!(cells[4] is DataGridViewTextBoxCell)))
                {
                    cells[4] = new DataGridViewTextBoxCell();
                }
                cells[5].Value = 0;
                cells[6].Value = 1;
                cells[7].Value = Modus_Stringfield[0];
                cells[8].Value = Kanal_Stringfield[0];
                cells[9].Value = 0;
                cells[10].Value = 0;
                cells[11].Value = false;
                cells = null;

                // delete the fields from the backup
                int gri = gr;
                int pvi = i;
                if (resetPVNames)
                {
                    VDF_Backup[gri, pvi].GlobalName = string.Empty;
                    for (int n = 0; n <= 15; n++)
                    {
                        VDF_Backup[gri, pvi].BitNamen[n] = string.Empty;
                    }
                }
                VDF_Backup[gri, pvi].VariablenTyp = 0;
                VDF_Backup[gri, pvi].Kopplung = 0;
                VDF_Backup[gri, pvi].StationsNR = 0;
                VDF_Backup[gri, pvi].DatenBereich = 0;
                VDF_Backup[gri, pvi].Offset = 0;
                VDF_Backup[gri, pvi].Anzahl = 0;
                VDF_Backup[gri, pvi].Modus = 0;
                VDF_Backup[gri, pvi].Intervall = 0;
                VDF_Backup[gri, pvi].Vorgabe = 0;
                foreach(DataGridViewCell cell in Gruppe_Einzel.Rows[i].Cells) {
				        cell.Style = Cell_NotOnline;
			        }
				    // When the project has VDFSichern set, the default-value column gets its own
				    // style on top of the not-online style.
				    if (GlobalFile.glbProject.VDFSichern != 0) {
					    Gruppe_Einzel[Gruppe_Einzel.Columns["clmVorgabe"].Index, i].Style = Cell_VDFSichern;
                    }
                // Colors are refreshed after each row is reset.
                setGroupColors(gr);
            }
        }
        /// <summary>
        /// Opens the bit-details dialog for the current PV and copies the edited global name back
        /// into the grid.
        /// </summary>
        private void btnClick(object sender, EventArgs e)
        {
            int SelectedRow = Gruppe_Einzel.CurrentCell.RowIndex;
            int SelectedColumn = Gruppe_Einzel.CurrentCell.ColumnIndex;
            frmBitDetails _frmBitDetails;
            Gruppe_Einzel.EndEdit(); // ersetzt Text != Value im Name FELD
            Gruppe_Einzel.CommitEdit(DataGridViewDataErrorContexts.Commit);
            // VDF_Backup is passed by ref so the dialog works on the same table.
            _frmBitDetails = new frmBitDetails(ActualPV, m_Mode, ref VDF_Backup);
            if (_frmBitDetails.ShowDialog() == DialogResult.OK)
            {
                // The name is looked up by the current group row in dgvGroups and the current PV
                // row, then written into the cell that was selected before the dialog opened.
                Gruppe_Einzel[SelectedColumn, SelectedRow].Value = VDF_Backup[dgvGroups.CurrentCell.RowIndex, Gruppe_Einzel.CurrentCell.RowIndex].GlobalName;
                Gruppe_Einzel.EndEdit();
                Name_List.Rows.Clear();
                // The name list is rebuilt from VDF_Backup so it shows the changed names.
                CreateNameListFromVDF();
                GlobalNamesChanged = false;
                // In mode 1 the chosen offset and bit count go back to ActualPV, and this form
                // closes with OK.
                if (m_Mode == 1)
                {
                    ActualPV.Offset = (short)_frmBitDetails.Offset;
                    ActualPV.BitAnzahl = (short)_frmBitDetails.BitCount; 
                    this.DialogResult = DialogResult.OK;
                    Close();
                }
            }
            // The dialog is disposed whether or not it returned OK.
            _frmBitDetails.Dispose();
            _frmBitDetails = null;
        }

        /// <summary>
        /// Lets the user pick a DB field in a dialog and writes the chosen item string into the
        /// current grid cell.
        /// </summary>
        private void SelectDBField(object sender, EventArgs e)
        {
            frmSelectDBField _frmSelectDBField = null;
            try
            {
                _frmSelectDBField = new frmSelectDBField();
                // Writes only on OK, with a non-null item string and a current cell.
                if (_frmSelectDBField.ShowDialog() == DialogResult.OK && _frmSelectDBField.ItemString != null && Gruppe_Einzel.CurrentCell != null)
                {
                    Gruppe_Einzel.EndEdit(); // ersetzt Text != Value im Name FELD
                    Gruppe_Einzel.CommitEdit(DataGridViewDataErrorContexts.Commit);
                    int col = Gruppe_Einzel.CurrentCell.ColumnIndex;
                    int row = Gruppe_Einzel.CurrentCell.RowIndex;
                    Gruppe_Einzel[col, row].Value = _frmSelectDBField.ItemString;
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Exclamation, null);
            }
            finally
            {
                // The finally block disposes the dialog after success and after any error.
                if (_frmSelectDBField != null && !_frmSelectDBField.IsDisposed)
                {
                    _frmSelectDBField.Dispose();
                }
                _frmSelectDBField = null;
            }
        }
    }
}
