using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
namespace ValvoTra
{
    public partial class frm_FB_EDITOR : System.Windows.Forms.Form
    {
        public void FB_Draw(structFB FB)
        {
            SplitContainer1.SuspendLayout();
            SplitContainer1.Panel2.SuspendLayout();
            try
            {
                if (SplitContainer1.Panel2.Controls.Count > 0)
                {
                    try
                    {
                        foreach (Control ctrl in SplitContainer1.Panel2.Controls)
                        {
                            var ctrlTag = ctrl.Tag.ToString();
                            if (ctrlTag.StartsWith("PV_"))
                            {
                                if (ctrl is Button)
                                {
                                    ctrl.Click -= FB_Button_Click;
                                    ctrl.MouseDown -= FB_Button_Mousedown;
                                }

                                if (ctrl is TextBox)
                                {
                                    ctrl.GotFocus -= FB_TextBox_GotFocus;
                                    ctrl.LostFocus -= FB_TextBox_LostFocus;
                                    ctrl.KeyPress -= FB_TextBox_Keypress;
                                    ctrl.KeyUp -= FB_TextBox_KeyUp;
                                }
                            }

                            if (ctrlTag.StartsWith("CONT"))
                            {
                                ctrl.Controls.Clear();
                            }
                        }
                    }

                    catch
                    {
                    }

                    for (int i = SplitContainer1.Panel2.Controls.Count - 1; i >= 0; i--)
                    {
                        SplitContainer1.Panel2.Controls[i].Dispose();
                    }

                    SplitContainer1.Panel2.Controls.Clear();
                }
            }

            catch
            {
            }

            try
            {
                if (FB.NR == 0)
                {
                    SplitContainer1.Panel2.ResumeLayout();
                    return;
                }

                Control.ControlCollection FormControl = SplitContainer1.Panel2.Controls;
                int Counter = FB.In_ParameterLength;
                if (FB.Out_ParameterLength > Counter)
                {
                    Counter = FB.Out_ParameterLength;
                }

                const int TextBoxH = 22; //Höhe einer TextBox
                const int DesW = 130;    //Breite der Beschreibung
                const int DesH = 14;     //Höhe der Beschreibung
                const int PVW = 80;      //Breite des PV Textes
                const int PVSelW = 28;   //Breite des Button für die PV Auswahl
                const int FBW = 300;     //Breite des FB

                const int HoeheCW = 60; //Festgelegte Höhe für Ein- und Ausgangszeile
                int ZeilenHoehe = 60;   //Höhe einer Parameterzeile
                int SpaltenSicherheitsAbstand = 50;
                var ctrl = CreateFBControl(ControllTypes.Box, "BACK_FB", FB.Name, SpaltenSicherheitsAbstand + 150 - 2, 38, FBW + 4, HoeheCW + Counter * ZeilenHoehe + 4, Color.Empty);
                ctrl.BackColor = Color.Black;
                ctrl.SendToBack();
                FormControl.Add(ctrl);
                var pnl = CreateFBControl(ControllTypes.Box, "SAVE_FB", FB.Name, SpaltenSicherheitsAbstand + 150, 40, FBW, HoeheCW + Counter * ZeilenHoehe, Color.Empty);
                pnl.BackColor = Color.LightSkyBlue;
                pnl.BringToFront();
                pnl.Controls.Add(CreateFBControl(ControllTypes.LabelMiddle, "", FB.Description, 10, 10, 280, 20, Color.Empty));

                const int BasisHeight = 16;
                pnl.Controls.Add(CreateFBControl(ControllTypes.LabelLeft, "", "IN:", 5, BasisHeight + 15, 50, 20, Color.Empty));
                for (int Counter1 = 0, loopTo = FB.In_ParameterLength - 1; Counter1 <= loopTo; Counter1++)
                {
                    pnl.Controls.Add(CreateFBControl(ControllTypes.LabelLeft, "", FB.In_Parameter_Type[Counter1], 4, BasisHeight + 40 + Counter1 * ZeilenHoehe, DesW, DesH, Color.Empty));
                    pnl.Controls.Add(CreateFBControl(ControllTypes.LabelLeft, "", FB.In_Parameter_Description[Counter1], 4, BasisHeight + 40 + Counter1 * ZeilenHoehe + 15, DesW, DesH, Color.Empty));
                    var BackColor = Color.White;
                    string S = "";
                    if (FB.In_Parameter[Counter1].sVorgabe != null && FB.In_Parameter[Counter1].sVorgabe.Length < 1)
                    {
                        S = GlobalFile.MakeStringFromPV(new PVADR((int)FB.In_Parameter[Counter1].GR, (int)FB.In_Parameter[Counter1].PV, (int)FB.In_Parameter[Counter1].Offset, (int)FB.In_Parameter[Counter1].Anzahl));
                        if (FB.In_Parameter[Counter1].Anzahl > 0)
                            BackColor = Color.FromArgb(230, 255, 230);// ' BackColor = lightgreen
                    }
                    else
                    {
                        S = FB.In_Parameter[Counter1].sVorgabe;
                        if (S is not null && S.Length > 0)
                            BackColor = Color.FromArgb(230, 230, 255);// ' BackColor = lightblue
                    }

                    FormControl.Add(CreateFBControl(ControllTypes.PV_AUSWAHL_Text, "PV_IN" + Counter1, S, SpaltenSicherheitsAbstand, BasisHeight + 80 + Counter1 * ZeilenHoehe, PVW, TextBoxH, BackColor));
                    FormControl.Add(CreateFBControl(ControllTypes.PV_AUSWAHL_Button, "PV_IN" + Counter1, "...", SpaltenSicherheitsAbstand + PVW, BasisHeight + 80 + Counter1 * ZeilenHoehe - 2, PVSelW, TextBoxH, Color.Empty));
                    S = "";
                    if (FB.In_Parameter[Counter1].sVorgabe != null && FB.In_Parameter[Counter1].sVorgabe.Length < 1)
                    {
                        if (FB.In_Parameter[Counter1].Anzahl > 1)
                            S = GlobalFile.glbProject.VDF[(int)FB.In_Parameter[Counter1].GR, (int)FB.In_Parameter[Counter1].PV].GlobalName;
                        if (FB.In_Parameter[Counter1].Anzahl == 1)
                            S = GlobalFile.glbProject.VDF[(int)FB.In_Parameter[Counter1].GR, (int)FB.In_Parameter[Counter1].PV].BitNamen[(int)FB.In_Parameter[Counter1].Offset];
                    }
                    else if (FB.In_Parameter[Counter1].sVorgabe is not null && FB.In_Parameter[Counter1].sVorgabe.Trim().Length > 0)
                        S = "CONST";
                    else
                        S = "";
                    FormControl.Add(CreateFBControl(ControllTypes.LabelMiddle, "PV_IN" + Counter1, S, 5, BasisHeight + 80 + 25 + Counter1 * ZeilenHoehe, 185, TextBoxH, Color.Empty));
                    switch (FB.In_Parameter_Optional[Counter1] - 1)
                    {
                        case 0: // "NEEDED"
                            {
                                FormControl.Add(CreateFBControl(ControllTypes.Line, "", "NEEDED", SpaltenSicherheitsAbstand + 100, BasisHeight + 90 + Counter1 * ZeilenHoehe, 50, 2, Color.Empty));
                                break;
                            }

                        case 1: // "OPTIONAL"
                            {
                                FormControl.Add(CreateFBControl(ControllTypes.Line, "", "OPTIONAL", SpaltenSicherheitsAbstand + 100, BasisHeight + 90 + Counter1 * ZeilenHoehe, 50, 2, Color.Empty));
                                break;
                            }

                        default:
                            {
                                FormControl.Add(CreateFBControl(ControllTypes.Line, "", "", SpaltenSicherheitsAbstand + 100, BasisHeight + 90 + Counter1 * ZeilenHoehe, 50, 2, Color.Empty));
                                break;
                            }
                    }
                }

                pnl.Controls.Add(CreateFBControl(ControllTypes.LabelRight, "", "OUT:", pnl.Width - 50, BasisHeight + 15, 50, 20, Color.Empty));
                for (int Counter1 = 0, loopTo1 = FB.Out_ParameterLength - 1; Counter1 <= loopTo1; Counter1++)
                {
                    pnl.Controls.Add(CreateFBControl(ControllTypes.LabelRight, "", FB.Out_Parameter_Type[Counter1], 166, BasisHeight + 40 + Counter1 * ZeilenHoehe, DesW, DesH, Color.Empty));
                    pnl.Controls.Add(CreateFBControl(ControllTypes.LabelRight, "", FB.Out_Parameter_Description[Counter1], 166, BasisHeight + 40 + Counter1 * ZeilenHoehe + 15, DesW, DesH, Color.Empty));
                    string S1;
                    var BackColor1 = Color.White;
                    S1 = GlobalFile.MakeStringFromPV(new PVADR((int)FB.Out_Parameter[Counter1].GR, (int)FB.Out_Parameter[Counter1].PV, (int)FB.Out_Parameter[Counter1].Offset, (int)FB.Out_Parameter[Counter1].Anzahl));
                    if (FB.Out_Parameter[Counter1].Anzahl > 0)
                        BackColor1 = Color.FromArgb(230, 255, 230);// ' BackColor = lightgreen
                    FormControl.Add(CreateFBControl(ControllTypes.PV_AUSWAHL_Text, "PV_OUT" + Counter1, S1, SpaltenSicherheitsAbstand + 500, BasisHeight + 80 + Counter1 * ZeilenHoehe, PVW, TextBoxH, BackColor1));
                    FormControl.Add(CreateFBControl(ControllTypes.PV_AUSWAHL_Button, "PV_OUT" + Counter1, "...", SpaltenSicherheitsAbstand + 500 + PVW, BasisHeight + 80 + Counter1 * ZeilenHoehe - 2, PVSelW, TextBoxH, Color.Empty));
                    S1 = "";
                    if (FB.Out_Parameter[Counter1].Anzahl > 1)
                        S1 = GlobalFile.glbProject.VDF[(int)FB.Out_Parameter[Counter1].GR, (int)FB.Out_Parameter[Counter1].PV].GlobalName;
                    if (FB.Out_Parameter[Counter1].Anzahl == 1)
                        S1 = GlobalFile.glbProject.VDF[(int)FB.Out_Parameter[Counter1].GR, (int)FB.Out_Parameter[Counter1].PV].BitNamen[(int)FB.Out_Parameter[Counter1].Offset];
                    FormControl.Add(CreateFBControl(ControllTypes.LabelMiddle, "PV_OUT" + Counter1, S1, SpaltenSicherheitsAbstand + 500, BasisHeight + 80 + 25 + Counter1 * ZeilenHoehe, 185, TextBoxH, Color.Empty));
                    switch (FB.Out_Parameter_Optional[Counter1] - 1)
                    {
                        case 0: // "NEEDED"
                            {
                                FormControl.Add(CreateFBControl(ControllTypes.Line, "", "NEEDED", SpaltenSicherheitsAbstand + 450, BasisHeight + 90 + Counter1 * ZeilenHoehe, 50, 2, Color.Empty));
                                break;
                            }

                        case 1: // "OPTIONAL"
                            {
                                FormControl.Add(CreateFBControl(ControllTypes.Line, "", "OPTIONAL", SpaltenSicherheitsAbstand + 450, BasisHeight + 90 + Counter1 * ZeilenHoehe, 50, 2, Color.Empty));
                                break;
                            }

                        default:
                            {
                                FormControl.Add(CreateFBControl(ControllTypes.Line, "", "", SpaltenSicherheitsAbstand + 450, BasisHeight + 90 + Counter1 * ZeilenHoehe, 50, 2, Color.Empty));
                                break;
                            }
                    }
                }

                if (!od)
                {
                    ToolStripComboBox cmb;
                    cmb = BedingungToolStripCombo;
                    cmb.Items.Clear();
                    cmb.Items.Add(GlobalFile.Language.GetString("*FB_Zyklisch"));
                    cmb.Items.Add(GlobalFile.Language.GetString("*FB_VDF_BEDINGUNG"));
                    cmb.Items.Add(GlobalFile.Language.GetString("*FB_VDF_BEDINGUNG_Steigend"));
                    cmb.Items.Add(GlobalFile.Language.GetString("*FB_VDF_BEDINGUNG_Fallend"));
                    cmb.Items.Add(GlobalFile.Language.GetString("*FB_Sekuendlich"));
                    cmb.Items.Add(GlobalFile.Language.GetString("*FB_Sekuendlich_10"));
                    cmb.Items.Add(GlobalFile.Language.GetString("*FB_Minütlich"));
                    cmb.Items.Add(GlobalFile.Language.GetString("*FB_Minütlich_5"));
                    cmb.Items.Add(GlobalFile.Language.GetString("*FB_Minütlich_10"));
                    cmb.Items.Add(GlobalFile.Language.GetString("*FB_Minütlich_15"));
                    cmb.Items.Add(GlobalFile.Language.GetString("*FB_Stündlich"));
                    cmb.Items.Add(GlobalFile.Language.GetString("*FB_TagesAbschluss"));
                    cmb.Items.Add(GlobalFile.Language.GetString("*FB_Tageswechsel"));
                    cmb.Items.Add(GlobalFile.Language.GetString("*FB_Wochenwechsel"));
                    cmb.Items.Add(GlobalFile.Language.GetString("*FB_Monatswechsel"));
                    cmb.Items.Add(GlobalFile.Language.GetString("*FB_Jahreswechsel"));
                    cmb.Items.Add(GlobalFile.Language.GetString("*FB_Bildwechsel"));
                    cmb.Items.Add(GlobalFile.Language.GetString("*FB_Startabgeschlossen"));
                    cmb.Items.Add(GlobalFile.Language.GetString("*FB_Beenden"));
                    cmb.Items.Add(GlobalFile.Language.GetString("*FB_FehlerCALROZO"));
                    cmb.Items.Add(GlobalFile.Language.GetString("*FB_Feldeingabe"));
                    cmb.Items.Add(GlobalFile.Language.GetString("*FB_LayerÄnderung"));
                    cmb = null;
                    od = true;
                }

                FB_PrivateDescription.Text = FB.Description_Private;
                try
                {
                    string sTrigger;
                    sTrigger = "";
                    if (FB.Trigger_MUST == -1)
                        sTrigger = GetTriggerStringforIndex(FB.Trigger);
                    else
                        sTrigger = GetTriggerStringforIndex(FB.Trigger_MUST);
                    switch (FB.Trigger)
                    {
                        case 2:
                        case 36:
                        case 37:
                            {
                                ToolStripTextBox_VDF.Text = FB.Trigger_Bedingung;
                                ToolStripTextBox_VDF.Visible = true;
                                ToolStripButton_VDF.Visible = true;
                                ToolStrip_VDF_gleich_eins.Visible = true;
                                switch (FB.Trigger)
                                {
                                    case 2:
                                        {
                                            ToolStrip_VDF_gleich_eins.Text = " = 1";
                                            break;
                                        }

                                    case 36:
                                        {
                                            ToolStrip_VDF_gleich_eins.Text = "0 -> 1";
                                            break;
                                        }

                                    case 37:
                                        {
                                            ToolStrip_VDF_gleich_eins.Text = "1 -> 0";
                                            break;
                                        }
                                }
                                break;
                            }

                        default:
                            {
                                ToolStripTextBox_VDF.Text = "";
                                ToolStripTextBox_VDF.Visible = false;
                                ToolStripButton_VDF.Visible = false;
                                ToolStrip_VDF_gleich_eins.Visible = false;
                                break;
                            }
                    }

                    if (FB.Trigger_MUST == -1)
                    {
                        BedingungToolStripCombo.Enabled = true;
                    }
                    else
                    {
                        BedingungToolStripCombo.Enabled = false;
                    }

                    for (int Counter1 = 0, loopTo2 = BedingungToolStripCombo.Items.Count - 1; Counter1 <= loopTo2; Counter1++)
                    {
                        if (Operators.CompareString(BedingungToolStripCombo.Items[Counter1].ToString(), sTrigger, false) == 0)
                        {
                            BedingungToolStripCombo.SelectedIndex = Counter1;
                            break;
                        }
                    }
                }
                catch (Exception ex)
                {
                }

                Draw_Deaktiviert_Status(FB.Deaktiviert);
                ToolStripLabel_FBNR.Text = "FB-NR " + FB.NR + "   " + GlobalFile.Language.GetString("*FB_TRIGGER") + ":";
                ToolStripLabel_Bezeichnung.Text = GlobalFile.Language.GetString("*FB_Description_Private") + ":";
                Label1.Text = FB.Typ + " , Version " + FB.Version + " ,  created " + FB.DateCreated + " ,  [ " + FB.Vendor + " / " + FB.Copyright + " ]";
                FormControl.Add(pnl);
                pnl.Click += FB_Mittenrein_Click;
                pnl.BringToFront();
                FormControl = null;
                SplitContainer1.Panel2.Refresh();
                if (!DoNoActualizeTreeview)
                {
                    if (GlobalFile.frm_ProjectTreeview0 is not null)
                    {
                        GlobalFile.frm_ProjectTreeview0.VonAussen_Mark_entry_FB(FB.NR);
                    }
                }
            }
            catch (Exception ex)
            {
                string S;
                S = ex.ToString();
                Interaction.MsgBox("Error FB_Draw" + "\r\n" + S);
            }

            SplitContainer1.ResumeLayout();
            SplitContainer1.Panel2.ResumeLayout();
        }

        public void Draw_Deaktiviert_Status(bool status)
        {
            if (status == true)
            {
                ToolStripButton1.Text = GlobalFile.Language.GetString("*FB_Deactivated_true");
                ToolStripButton1.ForeColor = Color.Red;
                ToolStripButton1.Checked = true;
            }
            else
            {
                ToolStripButton1.Text = GlobalFile.Language.GetString("*FB_Deactivated_false");
                ToolStripButton1.ForeColor = Color.Green;
                ToolStripButton1.Checked = false;
            }
        }

        private void HighLightListView(string S)
        {
            var dgv = dgv_FB_List;
            dgv.SuspendLayout();
            for (int c = 0, loopTo = dgv.Rows.Count - 1; c <= loopTo; c++)
            {
                if (Conversions.ToInteger(dgv[0, c].Value.ToString().Trim()) == Conversions.ToInteger(S.Trim()))
                {
                    dgv_FB_List.CurrentCell = dgv[0, c];
                    dgv[0, c].Selected = true;
                    dgv.Rows[c].Visible = true;
                }
                else
                {
                    dgv[0, c].Selected = false;
                }
            }

            dgv.ResumeLayout();
            dgv = null;
        }

        private void Update_FB_in_DGV(ref structFB tfb)
        {
            var dgv = dgv_FB_List;
            dgv.SuspendLayout();
            try
            {
                for (int Counter = 0, loopTo = dgv.RowCount - 1; Counter <= loopTo; Counter++)
                {
                    if (Operators.CompareString(dgv[0, Counter].Value.ToString(), Strings.Format(tfb.NR, "00"), false) == 0)
                    {
                        dgv[1, Counter].Value = tfb.Description_Private.Trim();
                        string Helpstr;
                        Helpstr = "";
                        Helpstr = GetTriggerStringforIndex(tfb.Trigger);
                        if (tfb.Trigger == 2)
                            Helpstr += " " + tfb.Trigger_Bedingung;
                        dgv[3, Counter].Value = Helpstr;
                        if (tfb.In_Parameter is object && tfb.In_Parameter.Length > 0)
                            dgv[4, Counter].Value = GlobalFile.MakeStringFromPV(new PVADR((int)tfb.In_Parameter[0].GR, (int)tfb.In_Parameter[0].PV, (int)tfb.In_Parameter[0].Offset, (int)tfb.In_Parameter[0].Anzahl));
                        if (tfb.Deaktiviert == true)
                        {
                            int c = 0;
                            do
                            {
                                dgv[c, Counter].Style.BackColor = Color.FromArgb(255, 120, 120);
                                c += 1;
                            }
                            while (c <= 4);
                        }
                        else
                        {
                            int c = 0;
                            do
                            {
                                dgv[c, Counter].Style.BackColor = Color.White;
                                c += 1;
                            }
                            while (c <= 4);
                        }

                        break;
                    }
                }
            }
            catch (Exception ex)
            {
            }

            dgv.ResumeLayout();
            dgv = null;
        }

        private void Fill_dgv_FB_List(string Filter = "")
        {
            int Counter = 0;
            try
            {
                var dgv = dgv_FB_List;
                dgv.SuspendLayout();
                dgv.Rows.Clear();
                foreach (var f in GlobalFile.GLB_FB_LIST)
                {
                    try
                    {
                        var fb = f == null ? default(structFB) : (structFB)f;
                        bool Print = false;
                        if (Filter.Length < 1)
                            Print = true;
                        if (Strings.InStr(1, fb.NR.ToString(), Filter, CompareMethod.Binary) > 0)
                            Print = true;
                        if (Strings.InStr(1, fb.Description_Private.Trim().ToLower(), Filter.ToLower(), CompareMethod.Binary) > 0)
                            Print = true;
                        if (Strings.InStr(1, fb.Typ.ToLower(), Filter.ToLower(), CompareMethod.Binary) > 0)
                            Print = true;
                        if (Print == true && fb.NR > 0)
                        {
                            dgv.Rows.Add();
                            dgv[0, Counter].Value = Strings.Format(fb.NR, "00");
                            dgv[1, Counter].Value = fb.Description_Private.Trim();
                            dgv[2, Counter].Value = fb.Typ;
                            string Helpstr;
                            Helpstr = "";
                            Helpstr = GetTriggerStringforIndex(fb.Trigger);
                            if (fb.Trigger == 2)
                                Helpstr += " " + fb.Trigger_Bedingung;
                            dgv[3, Counter].Value = Helpstr;
                            try
                            {
                                Helpstr = "";
                                if (fb.In_Parameter is not null)
                                {
                                    Helpstr = GlobalFile.MakeStringFromPV(new PVADR((int)fb.In_Parameter[0].GR, (int)fb.In_Parameter[0].PV, (int)fb.In_Parameter[0].Offset, (int)fb.In_Parameter[0].Anzahl));
                                }
                            }
                            catch (Exception ex)
                            {
                            }

                            dgv[4, Counter].Value = Helpstr;
                            if (fb.Deaktiviert == true)
                            {
                                int c = 0;
                                do
                                {
                                    dgv[c, Counter].Style.BackColor = Color.FromArgb(255, 120, 120);
                                    c += 1;
                                }
                                while (c <= 4);
                            }
                            else
                            {
                                int c = 0;
                                do
                                {
                                    dgv[c, Counter].Style.BackColor = Color.White;
                                    c += 1;
                                }
                                while (c <= 4);
                            }

                            try
                            {
                                Helpstr = "";
                                Helpstr = fb.Kategorie;
                                dgv[5, Counter].Value = Helpstr;
                            }
                            catch (Exception ex)
                            {
                            }

                            Counter += 1;
                        }
                    }
                    catch (Exception ex)
                    {
                    }
                }

                dgv.ResumeLayout();
                dgv = null;
            }
            catch (Exception ex)
            {
                Interaction.MsgBox("ERROR Fill_dgv_list:" + "\r\n" + ex.ToString());
            }
        }

        private void frm_FB_EDITOR_FormClosed(object sender, FormClosedEventArgs e)
        {
            GlobalFile.SaveFormState(this, "");
            SaveCellWidths();
        }

        private void frm_FB_EDITOR_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (GlobalFile.frm_ProjectTreeview0 is not null)
            {
                GlobalFile.frm_ProjectTreeview0.ChangeNameFB_ALL();
                GlobalFile.frm_ProjectTreeview0.VonAussenAktualisieren();
            }
        }

        private void frm_FB_EDITOR_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            GlobalFile.CallHelp(ParentForm, 7530);
        }
    }
}
