/*
 * Fills the group editor grid from the in-memory VDF_Backup table and builds the lookup lists it
 * needs. setStringFields builds the label arrays for channels, modes and intervals. FillGruppe
 * then uses those arrays to turn each stored number of one group into text, so setStringFields
 * must run first. After writing the 256 rows, FillGruppe calls SetComboBoxDataRangeCells to turn
 * data-range cells into dropdowns and ColorizeGroup to set cell styles; both of these read the
 * group at dgvGroups' current row. CreateNameListFromVDF separately indexes every named entry and
 * bit name of all groups into NameList for the Name_List grid, and MaxTextLength sizes the
 * dropdowns.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Text;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public partial class frmVDFGruppe : Form
    {
        /// <summary>
        /// Builds the label arrays that FillGruppe and ColorizeGroup index by stored numbers:
        /// Kanal_Stringfield by Kopplung, Modus_Stringfield by Modus and Intervall_Stringfield by
        /// Intervall. Modus_Stringfield and Intervall_Stringfield are not allocated here and must
        /// hold at least 9 and 10 slots.
        /// </summary>
        private void setStringFields()
        {
            int i;
            string Zusatz;
            // With constMaxChannels of 10 the array still gets 15 slots, because slots 9 to 14
            // always hold fixed labels; otherwise there is one slot per channel plus slot 0.
            if (GlobalFile.constMaxChannels == 10)
            {
                Kanal_Stringfield = new string[15];
            }
            else
            {
                Kanal_Stringfield = new string[GlobalFile.constMaxChannels + 1];
            }
            // Slot 0 is the offline label; FillGruppe falls back to it for out-of-range channel
            // numbers, and ColorizeGroup treats rows showing it as not linked.
            Kanal_Stringfield[0] = GlobalFile.Language.GetString("*Channelname_Offline");

            // Slots 1 to 8 are numbered channels read from zero-based alias and Kanal arrays, so
            // slot i uses index i - 1. Example: channel 3 with alias "Pump" becomes "3 - Pump - "
            // plus the name DRANETRANumberToName returns for Kanal[2, 0]; without an alias it
            // becomes "3 - " plus that name.
            for (i = 1; i <= 8; i++)
            {
                Zusatz = "";
                if (GlobalFile.glbProject.Channel_Alias_Names[i - 1] != null)
                {
                    Zusatz = GlobalFile.glbProject.Channel_Alias_Names[i - 1];
                }
                Kanal_Stringfield[i] = i + " - ";
                if (Zusatz.Length > 0)
                {
                    Kanal_Stringfield[i] += Zusatz + " - " + Channel.DRANETRANumberToName(GlobalFile.glbProject.Kanal[i - 1, 0]);
                }
                else
                {
                    Kanal_Stringfield[i] += Channel.DRANETRANumberToName(GlobalFile.glbProject.Kanal[i - 1, 0]);
                }
            }
            // Slots 9 to 14 are fixed labels. ColorizeGroup compares against slot 13 (Remanent) to
            // pick the remanent styles, so these positions must not move.
            Kanal_Stringfield[9] = GlobalFile.Language.GetString("*Channelname_VOKTCP/IPClient");
            Kanal_Stringfield[10] = GlobalFile.Language.GetString("*Channelname_DDE-DirektClient");
            Kanal_Stringfield[11] = GlobalFile.Language.GetString("*Channelname_VDF-Intern");
            Kanal_Stringfield[12] = GlobalFile.Language.GetString("*Channelname_FiFo");
            Kanal_Stringfield[13] = GlobalFile.Language.GetString("*Channelname_Remanent");
            Kanal_Stringfield[14] = GlobalFile.Language.GetString("*Channelname_DBConnection");
            // The extended channel range is labelled only when the project is not limited to 10
            // channels and uses the DotNet server version.
            if (GlobalFile.constMaxChannels != 10 && GlobalFile.glbProject.CALROZOVersion == CALROZO_Version.CALROZO_DotNet_Server)
            {
                // Writes empty strings into slots 16 through 20 (i + 1), so these show blank in
                // the channel column unless the next loop overwrites them.
                for (i = 15; i <= 19; i++)
                {
                    Kanal_Stringfield[i + 1] = "";
                }

                // Slots from 20 up to constMaxChannels - 1 get the same "number - alias - type"
                // text as slots 1 to 8.
                for (i = 20; i <= GlobalFile.constMaxChannels - 1; i++)
                {
                    Zusatz = "";
                    if (GlobalFile.glbProject.Channel_Alias_Names[i - 1] != null)
                    {
                        Zusatz = GlobalFile.glbProject.Channel_Alias_Names[i - 1];
                    }
                    Kanal_Stringfield[i] = i + " - ";
                    if (Zusatz.Length > 0)
                    {
                        Kanal_Stringfield[i] += Zusatz + " - " + Channel.DRANETRANumberToName(GlobalFile.glbProject.Kanal[i - 1, 0]);
                    }
                    else
                    {
                        Kanal_Stringfield[i] += Channel.DRANETRANumberToName(GlobalFile.glbProject.Kanal[i - 1, 0]);
                    }
                }
            }
            // Mode labels are indexed by the stored Modus value, 0 to 8.
            Modus_Stringfield[0] = GlobalFile.Language.GetString("*VDFMode_Cyclic");
            Modus_Stringfield[1] = GlobalFile.Language.GetString("*VDFMode_PicCyclic");
            Modus_Stringfield[2] = GlobalFile.Language.GetString("*VDFMode_Event");
            Modus_Stringfield[3] = GlobalFile.Language.GetString("*VDFMode_FIFOTable");
            Modus_Stringfield[4] = GlobalFile.Language.GetString("*VDFMode_WriteOnly");
            Modus_Stringfield[5] = GlobalFile.Language.GetString("*VDFMode_WriteReadOnce");
            Modus_Stringfield[6] = GlobalFile.Language.GetString("*VDFMode_DDEBlock");
            Modus_Stringfield[7] = GlobalFile.Language.GetString("*VDFMode_PicCyclicNoStart");
            Modus_Stringfield[8] = GlobalFile.Language.GetString("*VDFMode_PicCyclicNoStartIndex");
            // Only the first 8 channels are checked. One channel with type number 76 or 77 is
            // enough to switch the mode labels, and the loop stops at the first match.
            bool BACnetOnly = false;
            for (i = 0; i < 8; i++)
            {
                switch (GlobalFile.glbProject.Kanal[i, 0])
                {
                    case 76:
                    case 77:
                        BACnetOnly = true;
                        break;
                }
                if (BACnetOnly)
                {
                    break;
                }
            }
            // In that case mode 3 and modes 6 to 8 get dash placeholders instead of labels. The
            // indexes stay the same, so stored Modus values still map to the same slots.
            if (BACnetOnly)
            {
                Modus_Stringfield[0] = GlobalFile.Language.GetString("*VDFMode_Cyclic");
                Modus_Stringfield[1] = GlobalFile.Language.GetString("*VDFMode_PicCyclic");
                Modus_Stringfield[2] = GlobalFile.Language.GetString("*VDFMode_Event");
                Modus_Stringfield[3] = "------------------------------------3";
                Modus_Stringfield[4] = GlobalFile.Language.GetString("*VDFMode_WriteOnly");
                Modus_Stringfield[5] = GlobalFile.Language.GetString("*VDFMode_WriteReadOnce");
                Modus_Stringfield[6] = "------------------------------------6";
                Modus_Stringfield[7] = "------------------------------------7";
                Modus_Stringfield[8] = "------------------------------------7";
            }
            // Interval labels are indexed by the stored Intervall value, 0 to 9.
            Intervall_Stringfield[0] = GlobalFile.Language.GetString("*VDFIntrvl_max");
            Intervall_Stringfield[1] = GlobalFile.Language.GetString("*VDFIntrvl_1sec");
            Intervall_Stringfield[2] = GlobalFile.Language.GetString("*VDFIntrvl_5sec");
            Intervall_Stringfield[3] = GlobalFile.Language.GetString("*VDFIntrvl_10sec");
            Intervall_Stringfield[4] = GlobalFile.Language.GetString("*VDFIntrvl_30sec");
            Intervall_Stringfield[5] = GlobalFile.Language.GetString("*VDFIntrvl_1min");
            Intervall_Stringfield[6] = GlobalFile.Language.GetString("*VDFIntrvl_5min");
            Intervall_Stringfield[7] = GlobalFile.Language.GetString("*VDFIntrvl_10min");
            Intervall_Stringfield[8] = GlobalFile.Language.GetString("*VDFIntrvl_30min");
            Intervall_Stringfield[9] = GlobalFile.Language.GetString("*VDFIntrvl_60min");
        }

        /// <summary>
        /// Rebuilds NameList with one entry for every named process value and every named bit
        /// across all 256 groups of 256 entries, then sets Name_List's row count to match, so grid
        /// row n corresponds to NameList[n]. Each entry is {group, index, bit}, with bit -1
        /// standing for the variable's own name.
        /// </summary>
        private void CreateNameListFromVDF()
        {
            // The list and the grid rows are both cleared first, so repeated calls don't add
            // duplicates.
            NameList.Clear();
            DataGridView lvList = Name_List;
            lvList.Rows.Clear();

            int Group = 0;
            int i;
            int cntList = default;

            do
            {
                i = 0;
                do
                {
                    if (VDF_Backup[Group, i].GlobalName != null)
                    {
                        // Names that are empty or equal to the literal made of four double quotes
                        // are not listed. The ?? "" on the constant operands has no effect, since
                        // both constants are non-null.
                        if ((VDF_Backup[Group, i].GlobalName ?? "") != (string.Empty ?? "") && (VDF_Backup[Group, i].GlobalName ?? "") != ("\"\"\"\"" ?? ""))
                        {
                            cntList += 1;
                            NameList.Add(new int[] { Group, i, -1 });
                        }
                    }

                    // Bit names are checked independently of GlobalName, so a variable without a
                    // name can still add bit entries. Exactly 16 bit names (0 to 15) are read, so
                    // BitNamen must hold at least 16 elements; null elements count as empty and
                    // are skipped.
                    if (VDF_Backup[Group, i].BitNamen != null)
                    {
                        int j = 0;
                        do
                        {
                            if ((VDF_Backup[Group, i].BitNamen[j] ?? "") != (string.Empty ?? ""))
                            {

                                cntList += 1;
                                NameList.Add(new int[] { Group, i, j });
                            }
                            j += 1;
                        }
                        while (j <= 15);
                    }
                    i += 1;

                }
                while (i <= 255);
                Group += 1;

            }
            while (Group <= 255);

            // cntList rises with every NameList.Add, so the row count equals NameList.Count.
            lvList.RowCount = cntList;
            lvList = null;

        }

        /// <summary>
        /// Shows group Gruppe of VDF_Backup in Gruppe_Einzel as 256 rows, converting stored numbers
        /// into the label text built by setStringFields. SetComboBoxDataRangeCells and
        /// ColorizeGroup use the group at dgvGroups' current row, not Gruppe, so the two must agree
        /// for styles and data ranges to match the shown rows. Stored values can change here: an
        /// out-of-range VariablenTyp is reset to 0, and SetComboBoxDataRangeCells may rewrite
        /// DatenBereich.
        /// </summary>
        public void FillGruppe(int Gruppe)
        {
            // Becomes true when any row is linked to a channel other than 0 within the valid
            // range; only then are the limits checked at the end.
            bool KanalNotFB_in = false;

            // The default-value column is looked up by name; the other columns are addressed by
            // fixed positions 0 to 8.
            int ColumnVorgabe = Gruppe_Einzel.Columns["clmVorgabe"].Index;

            //Reserved-Checkbox
            if (Reserved_Backup[Gruppe] != 0)
            {
                chkReserved.getCheckBox.Checked = true;
            }
            else
            {
                chkReserved.getCheckBox.Checked = false;
            }
            // The change handler is detached while cells are filled and reattached at the end.
            // This keeps programmatic values, cell replacements and the DatenBereich rewrites from
            // running it as if the user had edited. Nothing between here and the reattach may
            // return early.
            Gruppe_Einzel.CellValueChanged -= CellValueChanged;
            DataGridView dvg = Gruppe_Einzel;
            int _Row = -1;
            //Hier wird der PV-Block gefüllt
            for (int r = 0, loopTo_Row = 255; r <= loopTo_Row; r++)
            {
                // The count column shows Anzahl plus one, so a stored 0 is displayed as 1.
                int i = VDF_Backup[Gruppe, r].Anzahl + 1;
                dvg[0, r].Value = VDF_Backup[Gruppe, r].GlobalName;

                // An out-of-range type number is reset to 0 in VDF_Backup itself, not just in the
                // display, so the label lookup cannot go past the end of VarTyp_Stringfield.
                if (VDF_Backup[Gruppe, r].VariablenTyp >= VarTyp_Stringfield.Length)
                {
                    VDF_Backup[Gruppe, r].VariablenTyp = 0;
                }
                dvg.Rows[r].Cells[1].Value = VarTyp_Stringfield[VDF_Backup[Gruppe, r].VariablenTyp];
                // With fewer than 18 channels only numbers up to 14 (the fixed labels) are valid;
                // otherwise the limit is constMaxChannels - 1. Anything above is shown as offline;
                // for example, Kopplung 20 with fewer than 18 channels shows slot 0.
                if (GlobalFile.GetChannelCount() < 18)
                {
                    if (VDF_Backup[Gruppe, r].Kopplung <= 14)
                    {
                        if (VDF_Backup[Gruppe, r].Kopplung != 0)
                            KanalNotFB_in = true;
                        dvg[2, r].Value = Kanal_Stringfield[VDF_Backup[Gruppe, r].Kopplung];
                    }
                    else
                    {
                        dvg[2, r].Value = Kanal_Stringfield[0];
                    }
                }
                else if (VDF_Backup[Gruppe, r].Kopplung <= GlobalFile.constMaxChannels - 1)
                {
                    if (VDF_Backup[Gruppe, r].Kopplung != 0)
                        KanalNotFB_in = true;
                    dvg[2, r].Value = Kanal_Stringfield[VDF_Backup[Gruppe, r].Kopplung];
                }
                else
                {
                    dvg[2, r].Value = Kanal_Stringfield[0];
                }

                // Station number and data area are written as stored; SetComboBoxDataRangeCells
                // may later replace the data-area cell with a dropdown.
                dvg[3, r].Value = VDF_Backup[Gruppe, r].StationsNR;
                dvg[4, r].Value = VDF_Backup[Gruppe, r].DatenBereich;
                // For Kopplung 1 to 11 (Kopplung - 1 between 0 and 10) the linked channel's type
                // is looked up. Other values, including 0 and the fixed labels above 11, show the
                // offset as a plain number.
                switch (VDF_Backup[Gruppe, r].Kopplung - 1)
                {
                    case >= 0 and <= 10: // case 0 To 10


                        switch (GlobalFile.glbProject.Kanal[VDF_Backup[Gruppe, r].Kopplung - 1, 0])
                        {
                            // For channel types 34, 38 and 55 the offset is shown in hex; for
                            // example, Offset 255 appears as "0xFF".
                            case 34:
                            case 38:
                            case 55:
                                {
                                    dvg[5, r].Value = "0x" + Conversion.Hex(VDF_Backup[Gruppe, r].Offset);
                                    break;
                                }


                            default:
                                dvg[5, r].Value = VDF_Backup[Gruppe, r].Offset;
                                break;
                        }

                        break;
                    default:
                        dvg[5, r].Value = VDF_Backup[Gruppe, r].Offset;
                        break;
                }
                dvg[6, r].Value = i;
                // Modus and Intervall are used unchecked as indexes, so they must lie within 0 to
                // 8 and 0 to 9.
                dvg[7, r].Value = Modus_Stringfield[VDF_Backup[Gruppe, r].Modus];
                dvg[8, r].Value = Intervall_Stringfield[VDF_Backup[Gruppe, r].Intervall];
                // For type 6 the default value is shown as two ASCII characters, built from the
                // bytes GlobalFile.I2B returns for index 1 and then index 0, with zero bytes
                // replaced by spaces.
                if (VDF_Backup[Gruppe, r].VariablenTyp == 6)
                {
                    dvg[ColumnVorgabe, r].Value = Encoding.ASCII.GetString(new byte[] { GlobalFile.I2B(VDF_Backup[Gruppe, r].Vorgabe, 1), GlobalFile.I2B(VDF_Backup[Gruppe, r].Vorgabe, 0) }).Replace("\0", " ");
                }
                else
                {
                    dvg[ColumnVorgabe, r].Value = VDF_Backup[Gruppe, r].Vorgabe;
                }
            }
            dvg = null;

            // This runs while the change handler is still detached, so swapping cells and
            // rewriting DatenBereich raise no edits.
            SetComboBoxDataRangeCells();

            ColorizeGroup();

            Gruppe_Einzel.CellValueChanged += CellValueChanged;

            // Limits are checked only for groups above 7 that have at least one linked row.
            if (Gruppe > 7 && KanalNotFB_in)
            {
                CheckVDFLimitations(Gruppe);
            }
        }

        /// <summary>
        /// Sets a base style on every cell of the 256 rows, alternating two shades between blocks
        /// of linked rows. It then overlays column 0 with marker styles for alarm, recipe,
        /// protocol, FB and RDLC entries. Later checks overwrite earlier ones, so their order sets
        /// precedence: RDLC over FB, FB over protocol, and so on. Any exception is shown in a
        /// message box.
        /// </summary>
        private void ColorizeGroup()
        {
            int newLengthAdj = default;
            bool colOn = default;
            //Einfärben der Hintergründe nach VDF-Speichersparkonzept
            try
            {
                // colAdj holds the index of the previous linked row and newLengthAdj that row's
                // displayed count; -1 means the row before was not linked.
                int colAdj = -1;
                DataGridViewCellStyle Cell = new DataGridViewCellStyle();
                Cell = Cell_NotOnline;
                int pvGroup = 0;
                // If reading the current cell fails, the error is ignored and group 0 is used.
                try
                {
                    if (dgvGroups.CurrentCell != null)
                        pvGroup = dgvGroups.CurrentCell.RowIndex;
                }
                catch (Exception ex)
                {

                }

                Check_4_FB_in_VDF(pvGroup);

                for (int i = 0; i <= 255; i++)
                {
                    // The count is read back from grid column 6, not from VDF_Backup, so
                    // FillGruppe must fill that column first; Val returns 0 for non-numeric text.
                    int newLength = (int)Math.Round(Conversion.Val(Gruppe_Einzel[6, i].Value));
                    // Rows whose channel cell shows the offline label are treated as not linked.
                    if (Operators.ConditionalCompareObjectNotEqual(Gruppe_Einzel[2, i].Value, Kanal_Stringfield[0], false))
                    {
                        // The shade flips when this row starts exactly where the previous linked
                        // row's span ends. Example: linked row 4 with count 2 followed by linked
                        // row 6 gives 4 + 2 = 6, so row 6 switches shade. If row 5 is linked
                        // instead, 4 + 2 ≠ 5 and it keeps row 4's shade.
                        if (colAdj > -1 && colAdj + newLengthAdj == i)
                        {
                            colOn = !colOn;
                        }
                        if (colOn)
                        {
                            // Type numbers 8, 9 and 14 to 18 (VariablenTyp - 8 in 0, 1 or 6 to 10)
                            // use the Online3/Online4 pair; all other types use Online2/Online1.
                            switch (VDF_Backup[pvGroup, i].VariablenTyp - 8)
                            {
                                case 0:
                                case 1:
                                case 6:
                                case 7:
                                case 8:
                                case 9:
                                case 10:
                                    Cell = Cell_Online3;
                                    break;
                                default:
                                    Cell = Cell_Online2;
                                    break;
                            }
                        }
                        else
                        {
                            switch (VDF_Backup[pvGroup, i].VariablenTyp - 8)
                            {
                                case 0:
                                case 1:
                                case 6:
                                case 7:
                                case 8:
                                case 9:
                                case 10:
                                    Cell = Cell_Online4;
                                    break;
                                default:
                                    Cell = Cell_Online1;
                                    break;
                            }
                        }

                        //Online
                        if (Operators.ConditionalCompareObjectEqual(Gruppe_Einzel[2, i].Value, Kanal_Stringfield[13], false))
                        {
                            //Remanent
                            if (colOn)
                            {
                                // Rows showing the Remanent label in slot 13 get the remanent pair
                                // instead of the type-based style, still following the current
                                // shade.
                                Cell = Cell_Remanent1;
                            }
                            else
                            {
                                Cell = Cell_Remanent2;
                            }
                        }
                        // Remembers this row as the reference for the next row's shade test.
                        colAdj = i;
                        newLengthAdj = newLength;
                    }
                    else
                    {
                        // An offline row flips the shade and resets colAdj, so the next linked row
                        // keeps the flipped shade without an adjacency test.
                        colOn = !colOn;
                        Cell = Cell_NotOnline;
                        colAdj = -1;
                    }

                    // Columns 0 to 11 get the base style; the checks below replace only the
                    // default-value column or column 0.
                    for (int j = 0; j <= 11; j++)
                    {
                        Gruppe_Einzel[j, i].Style = Cell;
                    }

                    // When VDFSichern is 1, the default-value column gets its own style on top of
                    // the base style.
                    if (GlobalFile.glbProject.VDFSichern == 1)
                    {
                        Gruppe_Einzel[Gruppe_Einzel.Columns["clmVorgabe"].Index, i].Style = Cell_VDFSichern;
                    }

                    if (GlobalFile.glbProject.Melde != 0)
                    {
                        // Each ranged alarm area starts at (GR, PV) and spans BitAnzahl / 16 rows.
                        // a is the last group and b the last row in that group, both computed with
                        // integer division. Example: GR 2, PV 10 and BitAnzahl 64 give 4 rows, a =
                        // 2 + 0 = 2 and b = 14 % 256 - 1 = 13, so rows 10 to 13 of group 2 are
                        // marked. In groups below a, every row with i >= PV is marked.
                        if (pvGroup >= GlobalFile.glbProject.MeldeBits_PV.GR && i >= GlobalFile.glbProject.MeldeBits_PV.PV)
                        {
                            int a = GlobalFile.glbProject.MeldeBits_PV.GR + GlobalFile.glbProject.MeldeBits_PV.BitAnzahl / 16 / 256;
                            int b = (GlobalFile.glbProject.MeldeBits_PV.PV + GlobalFile.glbProject.MeldeBits_PV.BitAnzahl / 16) % 256 - 1;
                            // A sum that is a multiple of 256 gives -1 here, which becomes 0.
                            if (b < 0)
                                b = 0;
                            if (pvGroup < a)
                            {
                                Gruppe_Einzel[0, i].Style = Cell_Alarms;
                            }
                            else if (pvGroup == a && i <= b)
                            {
                                Gruppe_Einzel[0, i].Style = Cell_Alarms;
                            }
                        }

                        // The same span test is applied to the acknowledgement area.
                        if (pvGroup >= GlobalFile.glbProject.MeldeQuittierung_PV.GR && i >= GlobalFile.glbProject.MeldeQuittierung_PV.PV)
                        {
                            int a = GlobalFile.glbProject.MeldeQuittierung_PV.GR + GlobalFile.glbProject.MeldeQuittierung_PV.BitAnzahl / 16 / 256;
                            int b = (GlobalFile.glbProject.MeldeQuittierung_PV.PV + GlobalFile.glbProject.MeldeQuittierung_PV.BitAnzahl / 16) % 256 - 1;
                            if (b < 0)
                                b = 0;
                            if (pvGroup < a)
                            {
                                Gruppe_Einzel[0, i].Style = Cell_Alarms;
                            }
                            else if (pvGroup == a && i <= b)
                            {
                                Gruppe_Einzel[0, i].Style = Cell_Alarms;
                            }
                        }

                        // The same span test is applied to the feedback area.
                        if (pvGroup >= GlobalFile.glbProject.MeldeRückmeldung_PV.GR && i >= GlobalFile.glbProject.MeldeRückmeldung_PV.PV)
                        {
                            int a = GlobalFile.glbProject.MeldeRückmeldung_PV.GR + GlobalFile.glbProject.MeldeRückmeldung_PV.BitAnzahl / 16 / 256;
                            int b = (GlobalFile.glbProject.MeldeRückmeldung_PV.PV + GlobalFile.glbProject.MeldeRückmeldung_PV.BitAnzahl / 16) % 256 - 1;
                            if (b < 0)
                                b = 0;
                            if (pvGroup < a)
                            {
                                Gruppe_Einzel[0, i].Style = Cell_Alarms;
                            }
                            else if (pvGroup == a && i <= b)
                            {
                                Gruppe_Einzel[0, i].Style = Cell_Alarms;
                            }
                        }

                        // The remaining alarm entries each mark a single row, and only when their
                        // BitAnzahl is positive.
                        if (GlobalFile.glbProject.MeldeSammelMeldung_PV.BitAnzahl > 0 && pvGroup == GlobalFile.glbProject.MeldeSammelMeldung_PV.GR && i == GlobalFile.glbProject.MeldeSammelMeldung_PV.PV)
                        {
                            Gruppe_Einzel[0, i].Style = Cell_Alarms;
                        }

                        if (GlobalFile.glbProject.MeldeFernSammelquittierung_PV.BitAnzahl > 0 && pvGroup == GlobalFile.glbProject.MeldeFernSammelquittierung_PV.GR && i == GlobalFile.glbProject.MeldeFernSammelquittierung_PV.PV)
                        {
                            Gruppe_Einzel[0, i].Style = Cell_Alarms;
                        }

                        if (GlobalFile.glbProject.MeldeBildMeldung_PV.BitAnzahl > 0 && pvGroup == GlobalFile.glbProject.MeldeBildMeldung_PV.GR && i == GlobalFile.glbProject.MeldeBildMeldung_PV.PV)
                        {
                            Gruppe_Einzel[0, i].Style = Cell_Alarms;
                        }

                        if (GlobalFile.glbProject.MeldeAkustikMeldung_PV.BitAnzahl > 0 && pvGroup == GlobalFile.glbProject.MeldeAkustikMeldung_PV.GR && i == GlobalFile.glbProject.MeldeAkustikMeldung_PV.PV)
                        {
                            Gruppe_Einzel[0, i].Style = Cell_Alarms;
                        }
                    }

                    if (GlobalFile.glbProject.Rezept != 0)
                    {
                        // There are up to 16 recipe areas. Rezept1 is the group, Rezept2 the first
                        // row and Rezept4 the size in bits, which gives Rezept4 / 16 rows.
                        // Example: Rezept2 20 and Rezept4 48 mark rows 20, 21 and 22.
                        bool IsRecept = false;
                        for (int j = 0; j <= 15; j++)
                        {
                            if (GlobalFile.glbProject.Rezept4[j] > 0 && pvGroup == GlobalFile.glbProject.Rezept1[j] && i >= GlobalFile.glbProject.Rezept2[j] && i < GlobalFile.glbProject.Rezept2[j] + GlobalFile.glbProject.Rezept4[j] / 16)
                            {
                                IsRecept = true;
                                break;
                            }
                        }
                        if (IsRecept)
                        {
                            Gruppe_Einzel[0, i].Style = Cell_Recept;
                        }
                    }

                    // The protocol marker applies to the one row given by ProtokollPV, and only
                    // when Proto is non-zero.
                    if (GlobalFile.glbProject.Proto != 0 && pvGroup == GlobalFile.glbProject.ProtokollPV.GR && i == GlobalFile.glbProject.ProtokollPV.PV)
                    {
                        Gruppe_Einzel[0, i].Style = Cell_protocoll;
                    }
                    // FB entries are checked after the alarm, recipe and protocol checks, so they
                    // replace those markers in column 0.
                    if (VDF_Backup[pvGroup, i].FB != 0)
                    {
                        Gruppe_Einzel[0, i].Style = Cell_FB_IN;
                    }

                    if (lstRDLC != null && lstRDLC.Count > 0)
                    {
                        // lstRDLC holds keys made of a three-digit group and a three-digit row;
                        // for example, group 5, row 12 is "005012". A match takes precedence over
                        // every other column 0 marker.
                        string sSearch = Strings.Format(pvGroup, "000") + Strings.Format(i, "000");
                        if (lstRDLC.Contains(sSearch))
                        {
                            Gruppe_Einzel[0, i].Style = Cell_RDLC;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.ToString());
            }
        }

        /// <summary>
        /// Returns the pixel width of the widest non-null entry of al drawn in ft, used as a
        /// dropdown width. The result is at least 50; a null list or a failure returns 100. al is
        /// passed by ref but is not reassigned.
        /// </summary>
        private int MaxTextLength(ref ArrayList al, Font ft)
        {
            int width = default;
            try
            {
                if (al == null)
                {
                    return 100;
                }
                // A zero window handle gives a Graphics for the screen, used here only for
                // measuring; it is disposed after the loop.
                IntPtr hwnd = new IntPtr(0);
                Graphics g = Graphics.FromHwnd(hwnd);
                for (int idx = 0, loopTo = al.Count - 1; idx <= loopTo; idx++)
                {
                    if (al[idx] != null)
                    {
                        SizeF size = g.MeasureString(al[idx].ToString(), ft);
                        int curSize = (int)Math.Round(size.Width);
                        if (curSize > width)
                            width = curSize;
                    }
                }
                g.Dispose();
                g = null;
                // Example: a widest entry of 37 pixels returns 50, and one of 140 returns 140.
                if (width > 50)
                    return width;
                else
                    return 50;
            }
            catch (Exception ex)
            {
                // After logging, the method falls through to the default width of 100.
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
            return 100;
        }

        /// <summary>
        /// Turns the data-range cells of the current group's rows into dropdowns filled from
        /// GlobalFile.GetDatenbereichListe, and selects the item matching the stored DatenBereich.
        /// With pvNr between 0 and 255 only that row is processed; the default -1 processes all
        /// rows. Rows without a channel or without a list get a plain text cell. Errors are logged
        /// and also shown.
        /// </summary>
        private void SetComboBoxDataRangeCells(int pvNr = -1)
        {
            try
            {
                // When data ranges are set manually, the cells are left untouched.
                if (GlobalFile.VarWiz_DataRangeManually)
                {
                    return;
                }

                int clmIndex;
                if (Gruppe_Einzel.Columns["clmDatenbereich"] != null)
                {
                    clmIndex = Gruppe_Einzel.Columns["clmDatenbereich"].Index;
                }
                else
                {
                    return;
                }
                // The group comes from dgvGroups' current row and defaults to 0 when there is
                // none.
                int pvGroup = 0;
                if (dgvGroups.CurrentCell != null)
                    pvGroup = dgvGroups.CurrentCell.RowIndex;
                int firstPV = 0;
                int lastPV = Gruppe_Einzel.RowCount - 1;
                if (pvNr >= 0 && pvNr <= 255)
                {
                    firstPV = pvNr;
                    lastPV = pvNr;
                }

                for (int pvNumber = firstPV, loopTo = lastPV; pvNumber <= loopTo; pvNumber++)
                {
                    bool bNull = false;
                    if (VDF_Backup[pvGroup, pvNumber].Kopplung > 0)
                    {
                        // List entries have the form "label#value". The label goes into the
                        // dropdown and the value into the cell's Tag list at the same position, so
                        // an index into one is valid for the other. Entries without '#' are
                        // skipped in both.
                        ArrayList _List = GlobalFile.GetDatenbereichListe(VDF_Backup[pvGroup, pvNumber]);
                        if (_List != null && _List.Count > 0)
                        {
                            // A new cell is created on every call, so items and appended numbers
                            // from earlier calls don't build up.
                            Gruppe_Einzel[clmIndex, pvNumber] = new DataGridViewComboBoxCell();
                            ((DataGridViewComboBoxCell)Gruppe_Einzel[clmIndex, pvNumber]).DropDownWidth = MaxTextLength(ref _List, Gruppe_Einzel.DefaultCellStyle.Font);
                            ((DataGridViewComboBoxCell)Gruppe_Einzel[clmIndex, pvNumber]).DisplayStyleForCurrentCellOnly = true;
                            Gruppe_Einzel[clmIndex, pvNumber].Tag = new List<string>();
                            foreach (var o in _List)
                            {
                                var _str = Conversions.ToString(o);
                                if (_str != null)
                                {
                                    var _str2 = _str.Split('#');
                                    if (_str2.Length >= 2)
                                    {
                                        ((DataGridViewComboBoxCell)Gruppe_Einzel[clmIndex, pvNumber]).Items.Add(_str2[0]);
                                        ((List<string>)Gruppe_Einzel[clmIndex, pvNumber].Tag).Add(_str2[1]);
                                    }
                                }
                            }

                            // The first item is selected by default; the matching below may
                            // replace it.
                            var _box = (DataGridViewComboBoxCell)Gruppe_Einzel[clmIndex, pvNumber];
                            if (_box.Items != null && _box.Items.Count > 0)
                            {
                                Gruppe_Einzel[clmIndex, pvNumber].Value = RuntimeHelpers.GetObjectValue(_box.Items[0]);
                            }
                            _box = null;

                            bool bOwn = false; // zuweisung eigener Datenbereich
                            // A value containing '-' is a range "first-last" of short numbers. The
                            // first entry whose range contains DatenBereich is selected, and the
                            // position within the range is appended to its label. A value without
                            // '-' must equal DatenBereich's text exactly. IndexOf finds the first
                            // equal value, so duplicate values resolve to the first item.
                            foreach (string s in (List<string>)Gruppe_Einzel[clmIndex, pvNumber].Tag)
                            {
                                if (s != null && s.Contains("-"))
                                {
                                    var range = s.Split('-');
                                    if (range.Length == 2)
                                    {
                                        short firstRange;
                                        short lastRange;

                                        if (short.TryParse(range[0], out firstRange) && short.TryParse(range[1], out lastRange))
                                        {
                                            int x = pvGroup;
                                            int y = pvNumber;
                                            if (VDF_Backup[x, y].DatenBereich >= firstRange && VDF_Backup[x, y].DatenBereich <= lastRange)
                                            {
                                                var idx = ((List<string>)Gruppe_Einzel[clmIndex, pvNumber].Tag).IndexOf(s);
                                                var dBereich = Conversions.ToString(((DataGridViewComboBoxCell)Gruppe_Einzel[clmIndex, pvNumber]).Items[idx]);
                                                int kanalNr = VDF_Backup[pvGroup, pvNumber].Kopplung;
                                                // For channel types 74, 105 and 106, a range
                                                // starting at k * 1024 + 1 subtracts k * 1024 from
                                                // the shown number. Example: range start 2049 with
                                                // DatenBereich 2050 shows the label plus " 2". Other
                                                // types and starts show DatenBereich unchanged.
                                                int adjust = 0;
                                                if (kanalNr > 0)
                                                {
                                                    kanalNr = GlobalFile.glbProject.Kanal[kanalNr - 1, 0];
                                                    switch (kanalNr)
                                                    {
                                                        case 74:
                                                        case 105:
                                                        case 106:
                                                            switch (firstRange)
                                                            {
                                                                case 1025:
                                                                    adjust = 1024;
                                                                    break;
                                                                case 2049:
                                                                    adjust = 2048;
                                                                    break;
                                                                case 3073:
                                                                    adjust = 3072;
                                                                    break;
                                                                case 4097:
                                                                    adjust = 4096;
                                                                    break;
                                                                case 5121:
                                                                    adjust = 5120;
                                                                    break;
                                                                case 6145:
                                                                    adjust = 6144;
                                                                    break;
                                                                case 7169:
                                                                    adjust = 7168;
                                                                    break;
                                                                case 8193:
                                                                    adjust = 8192;
                                                                    break;
                                                                case 9217:
                                                                    adjust = 9216;
                                                                    break;
                                                                case 10241:
                                                                    adjust = 10240;
                                                                    break;
                                                            }
                                                            break;
                                                    }
                                                }

                                                var box2 = ((DataGridViewComboBoxCell)Gruppe_Einzel[clmIndex, pvNumber]).Items;
                                                // The item text and the cell value are set to the
                                                // same string, so the value matches one of the
                                                // items.
                                                box2[idx] += " " + (VDF_Backup[x, y].DatenBereich - adjust).ToString();

                                                ((DataGridViewComboBoxCell)Gruppe_Einzel[clmIndex, pvNumber]).Value = dBereich + " " + (VDF_Backup[x, y].DatenBereich - adjust).ToString();
                                                bOwn = true;
                                                break;
                                            }
                                        }
                                    }
                                }

                                else if (VDF_Backup[pvGroup, pvNumber].DatenBereich.ToString() == s)
                                {
                                    var idx = ((List<string>)Gruppe_Einzel[clmIndex, pvNumber].Tag).IndexOf(s);
                                    var cboTag = Conversions.ToString(((DataGridViewComboBoxCell)Gruppe_Einzel[clmIndex, pvNumber]).Items[idx]);
                                    ((DataGridViewComboBoxCell)Gruppe_Einzel[clmIndex, pvNumber]).Value = cboTag;
                                    bOwn = true;
                                    break;
                                }
                            }

                            // With no match, the first Tag value becomes the new DatenBereich in
                            // VDF_Backup, so the stored data is changed to fit the list. For a
                            // range its start is used and appended to the first label. A failed
                            // parse leaves first at 0, which is appended to the label but not
                            // stored.
                            if (!bOwn)
                            {
                                var str = ((List<string>)Gruppe_Einzel[clmIndex, pvNumber].Tag)[0];
                                if (str != null && str.Contains("-"))
                                {
                                    short first;
                                    if (short.TryParse(str.Substring(0, str.IndexOf("-")), out first))
                                    {
                                        VDF_Backup[pvGroup, pvNumber].DatenBereich = first;
                                    }
                                    var box = (DataGridViewComboBoxCell)Gruppe_Einzel[clmIndex, pvNumber];
                                    var box2 = box.Items;
                                    box2[0] += " " + first;
                                    box.Value = box.Items[0];
                                    box = null;
                                }
                                else
                                {
                                    // A single value is stored if it parses; the display keeps the
                                    // first item selected above.
                                    short first;
                                    if (short.TryParse(str, out first))
                                    {
                                        VDF_Backup[pvGroup, pvNumber].DatenBereich = first;
                                    }
                                }

                                str = null;
                            }
                        }
                        else
                        {
                            // A linked row with an empty or missing list keeps an existing text
                            // cell; any other cell type is replaced below.
                            if (!(Gruppe_Einzel[clmIndex, pvNumber] is DataGridViewTextBoxCell))
                            {
                                bNull = true;
                            }
                        }
                    }
                    else
                    {
                        if (!(Gruppe_Einzel[clmIndex, pvNumber] is DataGridViewTextBoxCell))
                        {
                            bNull = true;
                        }
                    }
                    // The replacement text cell shows 0; the stored DatenBereich is not changed.
                    if (bNull)
                    {
                        Gruppe_Einzel[clmIndex, pvNumber] = new DataGridViewTextBoxCell();
                        Gruppe_Einzel[clmIndex, pvNumber].Value = 0;
                    }
                }
            }
            catch (Exception ex)
            {
                // The error is written to the log and also shown to the user.
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.ToString());
            }
        }
    }
}
