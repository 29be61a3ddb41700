/*
 * Builds the VDF group form and writes edits from the Gruppe_Einzel grid back into VDF_Backup,
 * whose entries are indexed by group (the row in dgvGroups) and by grid row. Each constructor
 * hooks the same four form events, builds the controls and then stores the mode plus an optional
 * starting PV, restrictions or name-list flag. setMultiPV copies one row onto the rows after it,
 * advancing offset and count. For each copy it calls the set* methods, which turn the text of one
 * grid column into a numeric field of the matching VDF_Backup entry.
 */
using System;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using ValvoTra.My.Resources;

namespace ValvoTra
{
    public partial class frmVDFGruppe
    {
        public frmVDFGruppe(PVADR pv, byte mode)
        {
            // Handlers are attached before InitializeComponent, and this same sequence starts
            // every constructor here.
            Load += frmVDFGruppe_Load;
            FormClosing += frmVDFGruppe_FormClosing;
            HelpRequested += frmVDFGruppe_HelpRequested;
            KeyDown += frmVDFGruppe_KeyDown;
            InitializeComponent();
            // Only this overload stores a starting PV; pvRes is left unset.
            ActualPV = pv;
            m_Mode = mode;
        }

        public frmVDFGruppe(Feld f, AdressTyp aTyp, byte mode)
        {
            Load += frmVDFGruppe_Load;
            FormClosing += frmVDFGruppe_FormClosing;
            HelpRequested += frmVDFGruppe_HelpRequested;
            KeyDown += frmVDFGruppe_KeyDown;
            InitializeComponent();
            m_Mode = mode;
            // Restrictions are built here from the field and address type rather than passed in.
            pvRes = new PVRestrictions(f, aTyp);
        }



        public frmVDFGruppe(Feld f, AdressTyp aTyp, byte mode, bool opennamelist)
        {
            Load += frmVDFGruppe_Load;
            FormClosing += frmVDFGruppe_FormClosing;
            HelpRequested += frmVDFGruppe_HelpRequested;
            KeyDown += frmVDFGruppe_KeyDown;
            InitializeComponent();
            m_Mode = mode;
            pvRes = new PVRestrictions(f, aTyp);
            // Same as the three-argument overload, plus the flag for opening the name list.
            m_openNameList = opennamelist;
        }



        public frmVDFGruppe(PVRestrictions res, byte mode)
        {
            Load += frmVDFGruppe_Load;
            FormClosing += frmVDFGruppe_FormClosing;
            HelpRequested += frmVDFGruppe_HelpRequested;
            KeyDown += frmVDFGruppe_KeyDown;
            InitializeComponent();
            // The caller's restrictions object is kept as given.
            pvRes = res;
            m_Mode = mode;
        }


        public frmVDFGruppe(byte mode)
        {
            Load += frmVDFGruppe_Load;
            FormClosing += frmVDFGruppe_FormClosing;
            HelpRequested += frmVDFGruppe_HelpRequested;
            KeyDown += frmVDFGruppe_KeyDown;
            InitializeComponent();

            // With only a mode, neither a PV nor restrictions are stored.
            m_Mode = mode;
        }

        /// <summary>
        /// Fills rows PV+1 through PV+count-1 of the current group from row PV. Offsets step
        /// forward from the source offset, and column 6 counts down by one per row.
        /// </summary>
        private void setMultiPV(int PV, int count)
        {
            // Requests running past 256 rows are ignored without a message; for example, PV 250
            // with count 6 is accepted, but count 7 is not.
            if (PV + count <= 256)
            {
                // A count of zero or less becomes 1. The copy loop then runs no times, but
                // ColorizeGroup still runs.
                if (count < 1)
                    count = 1;
                try
                {
                    // If no group row is current, this throws, and the error is logged and shown
                    // below.
                    int Gruppe = dgvGroups.CurrentRow.Index;
                    if (Gruppe_Einzel[1, PV].Value != null)
                    {
                        // Array-typed rows are never replicated, so the method returns before
                        // anything is changed.
                        switch (Gruppe_Einzel[1, PV].Value.ToString())
                        {
                            case "ARRAY OF BIT":
                            case "ARRAY OF BYTE":
                            case "ARRAY OF INTEGER":
                            case "ARRAY OF WORD":
                            case "ARRAY OF DINT":
                            case "ARRAY OF REAL":
                            case "ARRAY OF STRING":
                            case "ARRAY OF QUAD":
                            case "ARRAY OF DOUBLE":
                                {
                                    return;
                                }
                        }
                    }

                    // The running offset starts from the stored source offset, not from the grid
                    // cell, so any fractional part is kept.
                    double Offset = VDF_Backup[Gruppe, PV].Offset;
                    DataGridView currentDgt;
                    int ii;
                    var loopTo = checked(PV + count - 1);
                    for (ii = checked(PV + 1); ii <= loopTo; ii++)
                    {
                        currentDgt = Gruppe_Einzel;

                        // Columns 1 to 4, 7 and 8 are copied unchanged from the source row.
                        // Columns 5 and 6 are computed below.
                        currentDgt[1, ii].Value = RuntimeHelpers.GetObjectValue(currentDgt[1, PV].Value);
                        currentDgt[2, ii].Value = RuntimeHelpers.GetObjectValue(currentDgt[2, PV].Value);
                        currentDgt[3, ii].Value = RuntimeHelpers.GetObjectValue(currentDgt[3, PV].Value);
                        currentDgt[4, ii].Value = RuntimeHelpers.GetObjectValue(currentDgt[4, PV].Value);
                        int datenber = VDF_Backup[Gruppe, PV].DatenBereich;
                        // The step depends on the source row's channel and data range. With a
                        // start of 10 and a step of 0.5, the next two rows show Fix(10.5)=10 and
                        // Fix(11)=11.
                        Offset += GlobalFile.GetOffsetStep(VDF_Backup[dgvGroups.CurrentCell.RowIndex, PV].Kopplung, datenber);
                        // If the truncated offset falls outside the short range, the checked cast
                        // throws, and the catch block reports it.
                        currentDgt[5, ii].Value = checked((short)Math.Round(Conversion.Fix(Offset)));
                        // Each row takes the previous row's column 6 minus 1; for example, 5 in
                        // the source row gives 4, then 3.
                        currentDgt[6, ii].Value = Conversion.Val(RuntimeHelpers.GetObjectValue(currentDgt[6, checked(ii - 1)].Value)) - 1d;
                        currentDgt[7, ii].Value = RuntimeHelpers.GetObjectValue(currentDgt[7, PV].Value);
                        currentDgt[8, ii].Value = RuntimeHelpers.GetObjectValue(currentDgt[8, PV].Value);
                        // These setters read the cells written above, so they must come after
                        // them.
                        setVarTyp(Gruppe, ii);
                        setKanal(Gruppe, ii);
                        setStation(Gruppe, ii);
                        // The source's data range is copied onto the new row before setOffset runs
                        // for it.
                        VDF_Backup[Gruppe, ii].DatenBereich = VDF_Backup[Gruppe, PV].DatenBereich;
                        setOffset(Gruppe, ii);
                        // Anzahl is the previous row's column 6 minus 2. With the source at 5, row
                        // PV+1 gets Anzahl 3 while its column 6 shows 4.
                        VDF_Backup[Gruppe, ii].Anzahl = checked((short)Math.Round(Conversion.Val(RuntimeHelpers.GetObjectValue(Gruppe_Einzel[6, checked(ii - 1)].Value)) - 2d));
                        setModus(Gruppe, ii);
                        setIntervall(Gruppe, ii);
                    }

                    // hier wird nochmal das korrigiert, was die NumericUpDown Box bei Berechnung falsch gerundet hat. (Offset am Datenbereichsanfang hat Nachkommastellen)
                    var loopTo1 = checked(PV + count - 1);
                    int i;
                    for (i = checked(PV + 1); i <= loopTo1; i++)
                    {
                        currentDgt = Gruppe_Einzel;

                        // The second pass reads back each stored offset. If it has a fractional
                        // part, the cell is set to its integer part and setOffset runs again; for
                        // example, 12.5 becomes 12.
                        float erneut_a = VDF_Backup[Gruppe, i].Offset;
                        int erneut = checked((int)Math.Round((double)Conversion.Fix(erneut_a)));
                        if (erneut_a - erneut > 0f)
                        {
                            currentDgt[5, i].Value = erneut;
                            setOffset(Gruppe, i);
                        }

                        // This runs for every copied row, whether or not its offset was corrected.
                        SetComboBoxDataRangeCells(i);
                    }

                    // Coloring runs once, after all rows have been written.
                    ColorizeGroup();
                }
                catch (Exception ex)
                {
                    // Any failure is both logged and shown to the user. Rows already written
                    // before the failure stay changed.
                    GlobalFile.WriteToErrorLog(ex.ToString());
                    Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly);
                }
            }
        }

        private void setGlobalName(int gr, int pv)
        {
            // Column 0 holds the global name; a null cell converts to an empty string.
            VDF_Backup[gr, pv].GlobalName = Conversions.ToString(Gruppe_Einzel[0, pv].Value);
        }

        private void setVarTyp(int gr, int pv)
        {
            // A null cell makes ToString throw here.
            string DS = Gruppe_Einzel[1, pv].Value.ToString();
            {
                var withBlock = DS;
                // Text that matches none of the names leaves VariablenTyp unchanged.
                if ((withBlock ?? "") == "VDF Absolut")
                {
                    VDF_Backup[gr, pv].VariablenTyp = 0;
                }
                else if ((withBlock ?? "") == "BOOLEAN")
                {
                    VDF_Backup[gr, pv].VariablenTyp = 1;
                }
                else if ((withBlock ?? "") == "BYTE")
                {
                    VDF_Backup[gr, pv].VariablenTyp = 2;
                }
                else if ((withBlock ?? "") == "INTEGER")
                {
                    VDF_Backup[gr, pv].VariablenTyp = 3;
                }
                else if ((withBlock ?? "") == "DINT")
                {
                    VDF_Backup[gr, pv].VariablenTyp = 4;
                }
                else if ((withBlock ?? "") == "REAL")
                {
                    VDF_Backup[gr, pv].VariablenTyp = 5;
                }
                else if ((withBlock ?? "") == "STRING")
                {
                    VDF_Backup[gr, pv].VariablenTyp = 6;
                }
                else if ((withBlock ?? "") == "WORD")
                {
                    VDF_Backup[gr, pv].VariablenTyp = 7;
                }
                else if ((withBlock ?? "") == "QUAD")
                {
                    VDF_Backup[gr, pv].VariablenTyp = 10;
                }
                else if ((withBlock ?? "") == "DOUBLE")
                {
                    VDF_Backup[gr, pv].VariablenTyp = 11;
                }
                else if ((withBlock ?? "") == "ARRAY OF BIT")
                {
                    VDF_Backup[gr, pv].VariablenTyp = 12;
                }
                else if ((withBlock ?? "") == "ARRAY OF BYTE")
                {
                    VDF_Backup[gr, pv].VariablenTyp = 13;
                }
                else if ((withBlock ?? "") == "ARRAY OF INTEGER")
                {
                    // These codes do not follow the text order: ARRAY OF INTEGER is 8 and ARRAY OF
                    // WORD is 9, while QUAD and DOUBLE take 10 and 11.
                    VDF_Backup[gr, pv].VariablenTyp = 8; // Array of Integer
                }
                else if ((withBlock ?? "") == "ARRAY OF WORD")
                {
                    VDF_Backup[gr, pv].VariablenTyp = 9; // Array of Word
                }
                else if ((withBlock ?? "") == "ARRAY OF DINT")
                {
                    VDF_Backup[gr, pv].VariablenTyp = 14;
                }
                else if ((withBlock ?? "") == "ARRAY OF REAL")
                {
                    VDF_Backup[gr, pv].VariablenTyp = 15;
                }
                else if ((withBlock ?? "") == "ARRAY OF STRING")
                {
                    VDF_Backup[gr, pv].VariablenTyp = 16;
                }
                else if ((withBlock ?? "") == "ARRAY OF QUAD")
                {
                    VDF_Backup[gr, pv].VariablenTyp = 17;
                }
                else if ((withBlock ?? "") == "ARRAY OF DOUBLE")
                {
                    VDF_Backup[gr, pv].VariablenTyp = 18;
                }
            }
        }

        private void setKanal(int gr, int pv)
        {
            object DS = Gruppe_Einzel[2, pv].Value;
            bool shallscream = true;
            // The cell text is compared case-sensitively with localized channel names, so those
            // names must match the current language. Comparing against a true flag is the same as
            // testing the equality directly.
            if (shallscream == string.Equals(DS.ToString(), GlobalFile.Language.GetString("*Channelname_Offline"), StringComparison.Ordinal))
            {
                VDF_Backup[gr, pv].Kopplung = 0;
            }
            else if (shallscream == string.Equals(DS.ToString(), GlobalFile.Language.GetString("*Channelname_VOKTCP/IPClient"), StringComparison.Ordinal))
            {
                VDF_Backup[gr, pv].Kopplung = 9;
            }
            else if (shallscream == string.Equals(DS.ToString(), GlobalFile.Language.GetString("*Channelname_DDE-DirektClient"), StringComparison.Ordinal))
            {
                VDF_Backup[gr, pv].Kopplung = 10;
            }
            else if (shallscream == string.Equals(DS.ToString(), GlobalFile.Language.GetString("*Channelname_VDF-Intern"), StringComparison.Ordinal))
            {
                VDF_Backup[gr, pv].Kopplung = 11;
            }
            else if (shallscream == string.Equals(DS.ToString(), GlobalFile.Language.GetString("*Channelname_FiFo"), StringComparison.Ordinal))
            {
                // Choosing the FiFo channel also forces Modus to 3.
                VDF_Backup[gr, pv].Kopplung = 12;
                VDF_Backup[gr, pv].Modus = 3;
            }
            else if(shallscream == string.Equals(DS.ToString(), GlobalFile.Language.GetString("*Channelname_Remanent"), StringComparison.Ordinal))
            {
                VDF_Backup[gr, pv].Kopplung = 13;

                // If remanent storage is off for the project, the user is asked whether to switch
                // it on. The channel is set to 13 whichever answer is given.
                if (GlobalFile.glbProject.VDF_Remanent == 0)
                {
                    var dlgresult = Interaction.MsgBox(GlobalFile.Language.GetString("*VDF_Remanent_not_activated") 
                                           + Constants.vbCrLf + Constants.vbCrLf + GlobalFile.Language.GetString("*VDF_Remanent_activate_now"), MsgBoxStyle.Information | MsgBoxStyle.YesNo);
                    if (dlgresult == MsgBoxResult.Yes)
                    {
                        GlobalFile.glbProject.VDF_Remanent = 1;
                    }
                }


            }
            else if (shallscream == string.Equals(DS.ToString(), GlobalFile.Language.GetString("*Channelname_DBConnection"), StringComparison.Ordinal))
            {
                VDF_Backup[gr, pv].Kopplung = 14;
            }
            else
            {
                // Numbered channels look like "5 - Caption". InStr is 1-based, so " -" is found at
                // 2, and Left(1) gives "5", which sets Kopplung to 5. Without " -", Kopplung keeps
                // its old value.
                int spacepos = Strings.InStr(1, Conversions.ToString(Gruppe_Einzel[2, pv].Value), " -", CompareMethod.Binary); // Caption hinter Datenkanalnummer mitsenden, Caption wird an Datenbus ignoriert. 
                if (spacepos > 0)
                {
                    try
                    {
                        int val = Conversions.ToInteger(Strings.Left(Conversions.ToString(Gruppe_Einzel[2, pv].Value), checked(spacepos - 1)).Trim());
                        // Numbers outside 0 to 255 fall back to channel 0.
                        if (val > -1 & val < 256)
                        {
                            VDF_Backup[gr, pv].Kopplung = (byte)val;
                        }
                        else
                        {
                            VDF_Backup[gr, pv].Kopplung = 0;
                        }
                    }
                    catch (Exception ex)
                    {
                        // Text before " -" that is not a number also falls back to channel 0.
                        VDF_Backup[gr, pv].Kopplung = 0;
                    }
                }
            }
        }

        private void setStation(int gr, int pv)
        {
            try
            {
                // Station numbers must convert to a byte, 0 to 255.
                byte value = Conversions.ToByte(Gruppe_Einzel[3, pv].Value);
                VDF_Backup[gr, pv].StationsNR = value;
            }
            catch (Exception ex)
            {
                // Invalid input is undone by writing the stored station number back into the cell.
                Gruppe_Einzel[3, pv].Value = VDF_Backup[gr, pv].StationsNR;
            }
        }
    }
}
