/*
 * Handles the process-variable grid Gruppe_Einzel of the group dialog: it limits which cells may
 * be edited, reacts to clicks on cells and headers, turns a chosen row into the selection
 * ActualPV, and writes preset values. A row-header click commits pending edits and calls SelectPV.
 * SelectPV reads the row's type text and the field held in pvRes to fill ActualPV's group, index
 * and bit count, either directly, via the frmOffSet_BitCount dialog, or with fixed values in
 * address mode, and then closes the form with OK. ProcessPreSetting converts a hex, decimal or
 * binary preset into one or more words and stores them in both VDF_Backup and the grid's
 * clmVorgabe column. The code shares the form state ActualPV, pvRes, VDF_Backup, m_Mode and the
 * current row of dgvGroups.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public partial class frmVDFGruppe : System.Windows.Forms.Form
    {
        /// <summary>
        /// Vetoes edits by setting e.Cancel, using the type text in column 1, the value in column 6
        /// of the row above and the channel name in column 2. Editing any column other than 0 first
        /// removes Button controls from the grid's editing panel. The checks run in sequence and
        /// none resets e.Cancel to false, so a veto from an earlier check stands even if a later
        /// one would allow the edit.
        /// </summary>
        private void Gruppe_Einzel_CellBeginEdit(object sender, global::System.Windows.Forms.DataGridViewCellCancelEventArgs e)
        {
            // Reset Changes in Bool defaults
            if (e.ColumnIndex != 0)
            {
                foreach (global::System.Windows.Forms.Control ctrl in GlobalFile.EditingPanel(Gruppe_Einzel).Controls)
                {            
                    if (ctrl is global::System.Windows.Forms.Button)
                    {
                        GlobalFile.EditingPanel(Gruppe_Einzel).Controls.Remove(ctrl);
                    }
                }
            }

            if (e.RowIndex > 0)
            {
                int last_b;
                // Conversion.Val reads the leading number of the previous row's column 6 and gives
                // 0 for non-numeric text. The result is rounded to an int, so "3" yields 3 and
                // locks this row, while an empty cell yields 0 and locks nothing.
                last_b = (int)Math.Round(Conversion.Val(Gruppe_Einzel[6, e.RowIndex - 1].Value));
                if (last_b > 1)
                {
                    string last_type;
                    last_type = Gruppe_Einzel[1, e.RowIndex - 1].Value.ToString();
                    // A null type becomes the empty string, so it falls to the default case.
                    switch (last_type ?? "")
                    {
                        case "ARRAY OF INTEGER":
                        case "ARRAY OF WORD":
                        case "ARRAY OF DINT":
                        case "ARRAY OF REAL":
                        case "ARRAY OF STRING":
                        case "ARRAY OF QUAD":
                        case "ARRAY OF DOUBLE":
                            {
                                break;
                            }

                        // The previous row has a value above 1 in column 6 but is not an array
                        // type, so this row is locked except for column 0.
                        default:
                            {
                                if (e.ColumnIndex > 0)
                                {
                                    e.Cancel = true;
                                }

                                break;
                            }
                    }
                }
            }

            // Column 6 may only be edited for "VDF Absolut", STRING and the array types; every
            // other type cancels the edit.
            if (e.ColumnIndex == 6)
            {
                string type;
                type = Gruppe_Einzel[1, e.RowIndex].Value.ToString();
                switch (type ?? "")
                {
                    case "VDF Absolut":
                    case "STRING":
                    case "ARRAY OF INTEGER":
                    case "ARRAY OF WORD":
                    case "ARRAY OF DINT":
                    case "ARRAY OF REAL":
                    case "ARRAY OF STRING":
                    case "ARRAY OF QUAD":
                    case "ARRAY OF DOUBLE":
                        {
                            break;
                        }

                    default:
                        {
                            e.Cancel = true;
                            break;
                        }
                }
            }
            else if (Operators.ConditionalCompareObjectEqual(Gruppe_Einzel[2, e.RowIndex].Value, GlobalFile.Language.GetString("*Channelname_Remanent"), false))
            {
                switch (e.ColumnIndex)
                {
                    case 3:
                    case 4:
                    case 5:
                    case 7:
                    case 8:
                        {
                            e.Cancel = true;
                            break;
                        }
                }
            }
            else if (Operators.ConditionalCompareObjectEqual(Gruppe_Einzel[2, e.RowIndex].Value, GlobalFile.Language.GetString("*Channelname_DBConnection"), false))
            {
                switch (e.ColumnIndex)
                {
                    case 3:
                    case 4:
                    case 5:
                    case 7:
                    case 8:
                        {
                            e.Cancel = true;
                            break;
                        }
                }
            }
        }

        /// <summary>
        /// Reacts to clicks in three ways depending on where the click lands: a normal cell, a row
        /// header (ColumnIndex -1) or a column header (RowIndex -1).
        /// </summary>
        private void Gruppe_Einzel_CellClick(object sender, global::System.Windows.Forms.DataGridViewCellEventArgs e)
        {
            // Uses a non-short-circuit & on two bool checks; both sides are evaluated, but the
            // result matches &&.
            if (e.RowIndex > -1 & e.ColumnIndex > -1)
            {
                var argvpv = ActualPV;
                if (dgvGroups.CurrentCell != null)
                {
                    // Copies the current group row of dgvGroups and the current grid row into GR
                    // and PV before the column-specific handling.
                    argvpv.GR = (short)(dgvGroups.CurrentCell.RowIndex);
                    argvpv.PV = (short)(Gruppe_Einzel.CurrentRow.Index);
                }

                // Only column 9 does anything here. Columns 0 and the default case fall through
                // without action.
                switch (Gruppe_Einzel.CurrentCell.ColumnIndex)
                {
                    case 0:
                        {
                            break;
                        }

                    default:
                        {
                            break;
                        }

                    case 9:
                        {
                            // Vorgabe
                            OpenPresetDialog(e.RowIndex);
                            break;
                        }
                }
            }
            else if (e.ColumnIndex == -1)
            {
                // Single Row
                Gruppe_Einzel.EndEdit();
                // Ends and commits any pending edit, such as a combo box still in dropdown, so
                // SelectPV reads the committed type text in column 1.
                Gruppe_Einzel.CommitEdit(global::System.Windows.Forms.DataGridViewDataErrorContexts.Commit); // ComboBox im Dropdown
                if (e.RowIndex > -1)
                {
                    SelectPV(e.RowIndex);
                }
            }
            else if (e.RowIndex == -1)
            {
                try
                {
                    if (e.ColumnIndex >= 0)
                    {
                        // Whole Column
                        Gruppe_Einzel.ClearSelection();
                        // The current cell is moved to row 0 before the column is selected. With
                        // no rows this indexing throws, and the catch below swallows it.
                        Gruppe_Einzel.CurrentCell = Gruppe_Einzel[e.ColumnIndex, 0];
                        var loopTo = Gruppe_Einzel.RowCount - 1;
                        for (int i = 0, loopTo1 = loopTo; i <= loopTo1; i++)
                            Gruppe_Einzel[e.ColumnIndex, i].Selected = true;
                    }
                }
                catch (Exception ex)
                {
                    // Records and at once clears the VB error state, so a failed column selection
                    // has no visible effect.
                    ProjectData.SetProjectError(ex);
                    ProjectData.ClearProjectError();
                }
            }
        }

        /// <summary>
        /// Turns grid row PV into the dialog result. In PV mode (m_Mode 1) it validates the row
        /// against pvRes, derives a bit count from the row type and field kind, and may open
        /// frmOffSet_BitCount. In address mode (m_Mode 2) it uses fixed values. Any other mode does
        /// nothing.
        /// </summary>
        private void SelectPV(int PV)
        {
            if (m_Mode == 1) // PV Mode
            {
                // Warning on LineAnimation
                if (PV > 253)
                {
                    // Rows above 253 are refused when the target field is a line animation; the
                    // message is shown and nothing is changed.
                    if (pvRes != null && pvRes.getField is Feld_LinienAnimation)
                    {
                        Interaction.MsgBox(GlobalFile.Language.GetString("*LineAnimationPVError"), MsgBoxStyle.Exclamation, GlobalFile.Language.GetString("*InvalidPVSelection"));
                        return;
                    }
                }

                // Check if offset fits in current global section
                if (pvRes != null)
                {
                    // Rejects rows whose remaining words up to 256 are fewer than
                    // pvRes.getLBorder. For example, PV 250 with LBorder 8 fails because 8 > 256 -
                    // 250 = 6; the message then reports a maximum offset of 256 - 8 = 248.
                    if (pvRes.getLBorder > 256 - PV)
                    {
                        Interaction.MsgBox(GlobalFile.Language.GetString("*NotEnoughWords") + " " + pvRes.getLBorder + "\r\n" + GlobalFile.Language.GetString("*maxOffset") + " " + (256 - pvRes.getLBorder), MsgBoxStyle.Exclamation, GlobalFile.Language.GetString("*InvalidPVSelection"));
                        return;
                    }
                }

                // Group and row are stored in ActualPV before any type-based handling, so every
                // later exit path returns this selection.
                ActualPV.GR = (short)dgvGroups.CurrentCell.RowIndex;
                ActualPV.PV = (short)PV;
                // Maps the type text to a code: 0 VDF Absolut, 1 BOOLEAN, 2 BYTE, 3 INTEGER, 4
                // DINT, 5 REAL, 6 STRING, 7 WORD, 8 any array, 10 QUAD, 11 DOUBLE. Text not listed
                // keeps 0.
                int i_type = 0;
                // Abweichende Bitlänge innerhalb der Datenstrukturen
                if (pvRes != null)
                {
                    {
                        var withBlock = pvRes.getField;
                        var type = Gruppe_Einzel[1, PV].Value.ToString() ?? "";
                        switch (type ?? "")
                        {
                            case "VDF Absolut":
                                {
                                    i_type = 0;
                                    break;
                                }

                            case "BOOLEAN":
                                {
                                    i_type = 1;
                                    break;
                                }

                            case "BYTE":
                                {
                                    i_type = 2;
                                    break;
                                }

                            case "INTEGER":
                                {
                                    i_type = 3;
                                    break;
                                }

                            case "DINT":
                                {
                                    i_type = 4;
                                    break;
                                }

                            case "REAL":
                                {
                                    i_type = 5;
                                    break;
                                }

                            case "STRING":
                                {
                                    i_type = 6;
                                    break;
                                }

                            case "WORD":
                                {
                                    i_type = 7;
                                    break;
                                }

                            case "ARRAY OF INTEGER":
                            case "ARRAY OF WORD":
                            case "ARRAY OF DINT":
                            case "ARRAY OF REAL":
                            case "ARRAY OF STRING":
                            case "ARRAY OF QUAD":
                            case "ARRAY OF DOUBLE":
                                {
                                    i_type = 8;
                                    break;
                                }

                            case "QUAD":
                                {
                                    i_type = 10;
                                    break;
                                }

                            case "DOUBLE":
                                {
                                    i_type = 11;
                                    break;
                                }
                        }

                        // An ASCII field bound to a STRING row takes 16 bits per unit of column 6
                        // and closes at once; for example, 5 gives 80 bits. Other types fall
                        // through to the checks below.
                        if (withBlock is Feld_ASCII)
                        {
                            switch (i_type)
                            {
                                case 6:
                                    {
                                        ActualPV.BitAnzahl = Conversions.ToShort(Operators.MultiplyObject(16, Gruppe_Einzel[6, PV].Value));
                                        DialogResult = DialogResult.OK;
                                        this.Close();
                                        return;
                                    }

                                case int _ when 1 <= i_type && i_type <= 5:
                                case 7:
                                case 8:
                                    {
                                        break;
                                    }
                            }
                        }

                        // A decimal field gets a fixed width per type and sets Anzeige on the
                        // field: REAL and DOUBLE set 1, WORD sets 2, and BYTE, INTEGER, DINT and
                        // QUAD set 0. Code 0 sets OK without returning, and BOOLEAN, STRING and
                        // arrays break, so these continue to the bit-count handling below.
                        if (withBlock is Feld_Dezimal)
                        {

                            switch (i_type)
                            {
                                case 0:
                                    {
                                        DialogResult = DialogResult.OK;
                                        break;
                                    }

                                case 1: // BOOLEAN
                                    {
                                        break;
                                    }

                                case 2: // BYTE
                                    {
                                        ActualPV.BitAnzahl = 8;
                                        DialogResult = DialogResult.OK;
                                        ((Feld_Dezimal)pvRes.getField).Anzeige = 0;
                                        this.Close();

                                        return;
                                    }
                                case 3: // INTEGER
                                    {
                                        ActualPV.BitAnzahl = 16;
                                        DialogResult = DialogResult.OK;
                                        ((Feld_Dezimal)pvRes.getField).Anzeige = 0;
                                        this.Close();

                                        return;
                                    }

                                case 4: // DINT
                                    {
                                        ActualPV.BitAnzahl = 32;
                                        DialogResult = DialogResult.OK;
                                        ((Feld_Dezimal)pvRes.getField).Anzeige = 0;
                                        this.Close();

                                        return;
                                    }

                                case 5: // REAL
                                    {
                                        ActualPV.BitAnzahl = 32;
                                        DialogResult = DialogResult.OK;
                                        ((Feld_Dezimal)pvRes.getField).Anzeige = 1;
                                        this.Close();

                                        return;
                                    }

                                case 6: // STRING
                                    {
                                        // No STRING Indication
                                        break;
                                    }

                                case 7: // WORD
                                    {
                                        ActualPV.BitAnzahl = 16;
                                        DialogResult = DialogResult.OK;
                                        ((Feld_Dezimal)pvRes.getField).Anzeige = 2;
                                        this.Close();

                                        return;
                                    }

                                case 8:
                                case 9:
                                    {
                                        // No ARRAY Indication
                                        break;
                                    }

                                case 10:
                                    {
                                        ActualPV.BitAnzahl = 64;
                                        DialogResult = DialogResult.OK;
                                        ((Feld_Dezimal)pvRes.getField).Anzeige = 0;
                                        this.Close();

                                        return;
                                    }

                                case 11:
                                    {
                                        ActualPV.BitAnzahl = 64;
                                        DialogResult = DialogResult.OK;
                                        ((Feld_Dezimal)pvRes.getField).Anzeige = 1;
                                        this.Close();

                                        return;
                                    }
                            }
                        }

                        // An analog bar field accepts BYTE (8 bits), INTEGER and WORD (16), DINT
                        // and REAL (32), and QUAD and DOUBLE (64), then closes. STRING, arrays,
                        // BOOLEAN and code 0 continue below.
                        if (withBlock is Feld_AnalogBalken)
                        {
                            switch (i_type)
                            {
                                case 2: // BYTE
                                    {
                                        ActualPV.BitAnzahl = 8;
                                        DialogResult = DialogResult.OK;
                                        this.Close();
                                        return;
                                    }

                                case 3: // INTEGER
                                case 7: // WORD
                                    {
                                        ActualPV.BitAnzahl = 16;
                                        DialogResult = DialogResult.OK;
                                        this.Close();
                                        return;
                                    }

                                case 4: // DINT
                                case 5: // REAL
                                    {
                                        ActualPV.BitAnzahl = 32;
                                        DialogResult = DialogResult.OK;
                                        this.Close();
                                        return;
                                    }

                                case 6: // STRING
                                case 8:
                                case 9:
                                    {
                                        // Not allowed
                                        break;
                                    }

                                case 10:
                                case 11:
                                    {
                                        ActualPV.BitAnzahl = 64;
                                        DialogResult = DialogResult.OK;
                                        this.Close();
                                        return;
                                    }
                            }
                        }

                        // Pointer, message-text and symbol-animation fields close directly only
                        // for BYTE (8 bits) and INTEGER or WORD (16 bits). Every other type
                        // continues to the bit-count handling below.
                        if (withBlock is Feld_KreisZeiger || withBlock is Feld_MeldeText || withBlock is Feld_SymbolAnimation)
                        {
                            switch (i_type)
                            {
                                case 2: // BYTE
                                    {
                                        ActualPV.BitAnzahl = 8;
                                        DialogResult = DialogResult.OK;
                                        this.Close();
                                        return;
                                    }

                                case 3: // INTEGER
                                case 7: // WORD
                                    {
                                        ActualPV.BitAnzahl = 16;
                                        DialogResult = DialogResult.OK;
                                        this.Close();
                                        return;
                                    }

                                case 4: // DINT
                                case 5: // REAL
                                case 6: // STRING
                                    {
                                        // Not allowed
                                        break;
                                    }
                            }
                        }
                    }
                }

                // When pvRes allows only a PV choice, no offset dialog is shown. An array row
                // takes its bit count from the Anzahl stored in VDF_Backup for the selected group
                // and row; any other type keeps the BitAnzahl already held in ActualPV.
                if (pvRes != null && pvRes.getBitCount == BitCountMode.PV_Only)
                {
                    if (i_type == 8)
                    {
                        // IS ARRAY 
                        // Copy Size to PV
                        int intAnzahl;
                        intAnzahl = VDF_Backup[ActualPV.GR, ActualPV.PV].Anzahl;
                        ActualPV.BitAnzahl = (short)intAnzahl;
                        DialogResult = DialogResult.OK;
                        Close();
                        return;
                    }

                    ActualPV.BitAnzahl = ActualPV.BitAnzahl;

                    DialogResult = DialogResult.OK;
                    Close();
                    return;
                }

                // Otherwise the offset and bit-count dialog decides. For a STRING row its
                // BitVorgabe is the clmAnzahl cell times 2; for example, 4 gives 8.
                var offSetDialog = new frmOffSet_BitCount(ActualPV, pvRes);
                if (Conversions.ToBoolean(Operators.ConditionalCompareObjectEqual(Gruppe_Einzel.Rows[PV].Cells["clmVarType"].Value, "STRING", false)))
                {
                    offSetDialog.BitVorgabe = Conversions.ToInteger(Gruppe_Einzel.Rows[PV].Cells["clmAnzahl"].Value) * 2;
                }

                if (offSetDialog.ShowDialog() == DialogResult.OK)
                {
                    // On OK, ActualPV is replaced by the dialog's result. A decimal field with
                    // fewer than 32 bits gets Anzeige 0.
                    ActualPV = offSetDialog.PV;
                    if (pvRes != null && pvRes.getField is Feld_Dezimal)
                    {
                        if (ActualPV.BitAnzahl < 32)
                            ((Feld_Dezimal)pvRes.getField).Anzeige = 0;
                        // Reset front if wordwise
                    }

                    DialogResult = DialogResult.OK;
                    this.Close();
                }
                else
                {
                    // Cancelling resets DialogResult to None. This also clears an OK set earlier
                    // by the decimal-field branch for code 0.
                    DialogResult = DialogResult.None;
                }
            }
            else if (m_Mode == 2) // Address Mode
            {
                var loc_pva = ActualPV;
                loc_pva.GR = (short)dgvGroups.CurrentCell.RowIndex;
                loc_pva.PV = (short)PV;
                loc_pva.Offset = 0;
                loc_pva.BitAnzahl = 16;
                // Adressvergabe 16 Bit
                DialogResult = DialogResult.OK;
                this.Close();
            }
        }

        /// <summary>
        /// Stores a preset for row pv of group gr. First the input is converted to decimal text
        /// according to zSys; an unknown number system returns without changes. Then that text is
        /// written by type into VDF_Backup[gr, pv].Vorgabe and the clmVorgabe grid cell. DINT and
        /// REAL fill two rows, and STRING fills one row per two characters.
        /// </summary>
        private void ProcessPreSetting(string vorgabeString, VorgabeTyp type, ZahlenSystem zSys, ByteOrder bOrder, int gr, int pv)
        {
            int intVorgabe = Gruppe_Einzel.Columns["clmVorgabe"].Index;
            string finVorgabe;
            switch (zSys)
            {
                case ZahlenSystem.ZahlenSystem_Hex: // HEX
                    {
                        // The VB "&H" prefix makes Val read the text as hex, so "1F" becomes 31.
                        // The result is turned back into decimal text.
                        double argdval = Conversion.Val("&H" + vorgabeString);
                        finVorgabe = argdval.ToString();
                        break;
                    }

                case ZahlenSystem.ZahlenSystem_Dez: // Dez
                    {
                        finVorgabe = vorgabeString;
                        break;
                    }

                case ZahlenSystem.ZahlenSystem_Bin:  // BIN
                    {
                        int retBinary;
                        // Binary input is also reduced to decimal text, so every branch below
                        // parses the same form.
                        retBinary = GlobalFile.Binary2Decimal(vorgabeString);
                        finVorgabe = retBinary.ToString();
                        break;
                    }
                default:
                    {
                        return;
                    }
            }

            switch (type)
            {
                case VorgabeTyp.VorgabeTyp_Bool:
                    {
                        // Boolean
                        bool loc_b = Conversions.ToBoolean(finVorgabe);
                        if (loc_b == true)
                        {
                            VDF_Backup[gr, pv].Vorgabe = 1;
                            Gruppe_Einzel[intVorgabe, pv].Value = 1;
                        }
                        else
                        {
                            VDF_Backup[gr, pv].Vorgabe = 0;
                            Gruppe_Einzel[intVorgabe, pv].Value = 0;
                        }

                        break;
                    }

                case VorgabeTyp.VorgabeTyp_Byte:
                    {
                        // Byte
                        VDF_Backup[gr, pv].Vorgabe = Conversions.ToByte(finVorgabe);
                        Gruppe_Einzel[intVorgabe, pv].Value = Conversions.ToByte(finVorgabe);
                        break;
                    }

                case VorgabeTyp.VorgabeTyp_Int:
                    {
                        // Integer
                        VDF_Backup[gr, pv].Vorgabe = (short)Conversions.ToInteger(finVorgabe);
                        Gruppe_Einzel[intVorgabe, pv].Value = Conversions.ToInteger(finVorgabe);
                        break;
                    }

                case VorgabeTyp.VorgabeTyp_DInt:
                    {
                        // DINT
                        int _temp;
                        // DINT text must parse with the invariant format. On failure a message is
                        // shown and nothing is stored.
                        if (!int.TryParse(finVorgabe, global::System.Globalization.NumberStyles.Any, global::System.Globalization.NumberFormatInfo.InvariantInfo, out _temp))
                        {
                            Interaction.MsgBox(GlobalFile.Language.GetString("*PresetParseError"), MsgBoxStyle.Exclamation);
                            return;
                        }
                        // BitConverter.GetBytes returns the bytes in machine order; on a
                        // little-endian machine bytes 0 and 1 form the low word. LowHigh puts the
                        // low-word bytes into row pv and the high-word bytes into row pv + 1, and
                        // the other order swaps them.
                        var bytes = BitConverter.GetBytes(_temp);
                        int word1, word2;
                        if (bOrder == ByteOrder.ByteOrder_LowHigh)
                        {
                            word1 = GlobalFile.B2I(bytes[0], bytes[1]);
                            word2 = GlobalFile.B2I(bytes[2], bytes[3]);
                        }
                        else
                        {
                            word1 = GlobalFile.B2I(bytes[2], bytes[3]);
                            word2 = GlobalFile.B2I(bytes[0], bytes[1]);
                        }

                        VDF_Backup[gr, pv].Vorgabe = (short)word1;
                        Gruppe_Einzel[intVorgabe, pv].Value = word1;
                        // The second word goes to the next row, so pv + 1 must exist in both
                        // VDF_Backup and the grid.
                        VDF_Backup[gr, pv + 1].Vorgabe = (short)word2;
                        Gruppe_Einzel[intVorgabe, pv + 1].Value = word2;
                        break;
                    }

                case VorgabeTyp.VorgabeTyp_Real:
                    {
                        // Real
                        float _temp;
                        // Tries the current culture first and the invariant format second. In a
                        // comma-decimal culture "1,5" parses on the first try, while "1.5" fails
                        // there, because Float does not allow group separators, and then parses
                        // invariantly as 1.5.
                        if (!float.TryParse(finVorgabe, global::System.Globalization.NumberStyles.Float, global::System.Globalization.CultureInfo.CurrentCulture, out _temp) && !float.TryParse(finVorgabe, global::System.Globalization.NumberStyles.Any, global::System.Globalization.NumberFormatInfo.InvariantInfo, out _temp))
                        {
                            Interaction.MsgBox(GlobalFile.Language.GetString("*PresetParseError"), MsgBoxStyle.Exclamation);
                            return;
                        }
                        // The float's four bytes are split into two words exactly as in the DINT
                        // case, filling rows pv and pv + 1.
                        var bytes = BitConverter.GetBytes(_temp);
                        int word1, word2;
                        if (bOrder == ByteOrder.ByteOrder_LowHigh)
                        {
                            word1 = GlobalFile.B2I(bytes[0], bytes[1]);
                            word2 = GlobalFile.B2I(bytes[2], bytes[3]);
                        }
                        else
                        {
                            word1 = GlobalFile.B2I(bytes[2], bytes[3]);
                            word2 = GlobalFile.B2I(bytes[0], bytes[1]);
                        }

                        VDF_Backup[gr, pv].Vorgabe = (short)word1;
                        Gruppe_Einzel[intVorgabe, pv].Value = word1;
                        VDF_Backup[gr, pv + 1].Vorgabe = (short)word2;
                        Gruppe_Einzel[intVorgabe, pv + 1].Value = word2;
                        break;
                    }

                case VorgabeTyp.VorgabeTyp_String:
                    {
                        // String
                        if (finVorgabe != null)
                        {

                            string strVorgabe = string.Copy(finVorgabe);

                            // The text is forced to an even length so that each word holds two
                            // characters: empty text becomes two spaces and odd text gets one
                            // trailing space. For example, "ABC" becomes "ABC " and fills two
                            // words.
                            if (strVorgabe.Length == 0)
                            {
                                // Platzhalter eingeben
                                // bedingt durch Reihenfolge im Bitweisen Zugriff (reihenfolge Low-High | High-Low) => Beide Zeichen Tauschen Funktion
                                strVorgabe = "  ";
                            }
                            else if (strVorgabe.Length % 2 != 0)
                            {
                                // ungerade Länge
                                strVorgabe = strVorgabe + " ";
                            }

                            var chrP = new byte[strVorgabe.Length - 1 + 1];
                            {
                                var loopTo = strVorgabe.Length;
                                for (int i = 1; i <= loopTo; i++)
                                    chrP[i - 1] = (byte)Strings.Asc(Strings.Mid(strVorgabe, i, 1));
                            }

                            // After padding the length is even, so the rounding yields exactly
                            // half the byte count; for example, 4 bytes give 2 words.
                            var wP = new int[(int)Math.Round(Math.Round(unchecked((double)chrP.Length / 2d) - 1d) + 1)];
                            int k = 0;
                            {
                                var loopTo1 = unchecked(chrP.Length) - 2;
                                for (int i2 = 0, loopTo2 = loopTo1; i2 <= loopTo2; i2 += 2)
                                {
                                    // Each pair is passed with the second character first, so
                                    // characters 0 and 1 go to B2I as (1, 0).
                                    wP[k] = GlobalFile.B2I(chrP[i2 + 1], chrP[i2]);
                                    k += 1;
                                }
                            }

                            {
                                var loopTo3 = unchecked(wP.Length) - 1;
                                for (int i3 = 0, loopTo4 = loopTo3; i3 <= loopTo4; i3++)
                                {
                                    // Word i3 goes to row pv + i3, so a preset of n characters,
                                    // rounded up to even, fills n / 2 consecutive rows starting at
                                    // pv.
                                    VDF_Backup[gr, pv + i3].Vorgabe = (short)wP[i3];
                                    if (Conversions.ToBoolean(Operators.ConditionalCompareObjectEqual(Gruppe_Einzel[Gruppe_Einzel.Columns["clmVarType"].Index, pv + i3].Value, "STRING", false)))
                                    {
                                        // STRING rows display the word as two characters, rebuilt
                                        // from I2B index 1 and then index 0. Other rows display
                                        // the numeric word.
                                        Gruppe_Einzel[intVorgabe, pv + i3].Value = Conversions.ToString(Strings.Chr(GlobalFile.I2B(wP[i3], 1))) + Conversions.ToString(Strings.Chr(GlobalFile.I2B(wP[i3], 0)));
                                    }
                                    else
                                    {
                                        Gruppe_Einzel[intVorgabe, pv + i3].Value = wP[i3];
                                    }
                                }
                            }
                        }

                        break;
                    }

                case VorgabeTyp.VorgabeTyp_Word:
                    {
                        // WORD
                        VDF_Backup[gr, pv].Vorgabe = (short)Conversions.ToInteger(finVorgabe);
                        Gruppe_Einzel[intVorgabe, pv].Value = Conversions.ToInteger(finVorgabe);
                        break;
                    }
            }
        }
    }
}
