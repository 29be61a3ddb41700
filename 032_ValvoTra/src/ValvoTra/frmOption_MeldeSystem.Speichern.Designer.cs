using System;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.VisualBasic;
using System.Windows.Forms;
using System.Drawing;

namespace ValvoTra
{
	public partial class frmOption_MeldeSystem : System.Windows.Forms.Form
	{
        void storeSettings()
        {
            GlobalFile.glbProject.Meldeordner = this.txtMeldeOrdner.Text;
            GlobalFile.glbProject.MeldeArchiv = this.txtArchivOrdner.Text;

            if (this.chkASCII.Checked)
            {
                GlobalFile.glbProject.MeldeProtoDatei = 1;
            }
            else if (this.chkMGD.Checked)
            {
                GlobalFile.glbProject.MeldeProtoDatei = 2;
            }
            else if (this.chkDatabase.Checked)
            {
                GlobalFile.glbProject.MeldeProtoDatei = 4;
            }
            else
            {
                GlobalFile.glbProject.MeldeProtoDatei = 0;
            }
            string ConnectionName = this.cmbDatabase.Text;
            if (ConnectionName != null)
            {
                GlobalFile.glbProject.MeldeDBConnection = this.cmbDatabase.Text;
            }
            else
            {
                GlobalFile.glbProject.MeldeDBConnection = string.Empty;
            }

            if (this.chkPrinter.Checked)
            {
                GlobalFile.glbProject.MeldeProtoDrucker = 1;
            }
            else
            {
                GlobalFile.glbProject.MeldeProtoDrucker = 0;
            }
            GlobalFile.glbProject.MeldeBits_PV = new PVADR(this.txtMeldeBits.Text);
            GlobalFile.glbProject.MeldeQuittierung_PV = new PVADR(this.txtQuittBits.Text);
            GlobalFile.glbProject.MeldeRückmeldung_PV = new PVADR(this.txtRückAdr.Text);
            GlobalFile.glbProject.MeldeSammelMeldung_PV = new PVADR(this.txtSammelAdr.Text);
            GlobalFile.glbProject.MeldeFernSammelquittierung_PV = new PVADR(this.txtFernSammel.Text);
            GlobalFile.glbProject.MeldeSammelVon = Conversions.ToInteger(this.txtSammelVon.Text);
            GlobalFile.glbProject.MeldeSammelBis = Conversions.ToInteger(this.txtSammelBis.Text);
            GlobalFile.glbProject.MeldeBildMeldung_PV = GlobalFile.MakePVFromString(this.txtBildMeldung.Text);
            GlobalFile.glbProject.MeldeAkustikMeldung_PV = GlobalFile.MakePVFromString(this.txtAkMeldung.Text);
            GlobalFile.glbProject.MeldeSprache = this.cmbSprache.SelectedIndex;

            GlobalFile.glbProject.MeldeBezBereich[0] = this.txtBez1.Text;
            GlobalFile.glbProject.MeldeBezBereich[1] = this.txtBez2.Text;
            GlobalFile.glbProject.MeldeBezBereich[2] = this.txtBez3.Text;
            GlobalFile.glbProject.MeldeBezBereich[3] = this.txtBez4.Text;
            GlobalFile.glbProject.MeldeVonZeile[0] = Conversions.ToInteger(this.txtVon1.Text);
            GlobalFile.glbProject.MeldeVonZeile[1] = Conversions.ToInteger(this.txtVon2.Text);
            GlobalFile.glbProject.MeldeVonZeile[2] = Conversions.ToInteger(this.txtVon3.Text);
            GlobalFile.glbProject.MeldeVonZeile[3] = Conversions.ToInteger(this.txtVon4.Text);
            GlobalFile.glbProject.MeldeBisZeile[0] = Conversions.ToInteger(this.txtBis1.Text);
            GlobalFile.glbProject.MeldeBisZeile[1] = Conversions.ToInteger(this.txtBis2.Text);
            GlobalFile.glbProject.MeldeBisZeile[2] = Conversions.ToInteger(this.txtBis3.Text);
            GlobalFile.glbProject.MeldeBisZeile[3] = Conversions.ToInteger(this.txtBis4.Text);

            GlobalFile.glbProject.MeldeBezBereich[4] = this.txtBez5.Text;
            GlobalFile.glbProject.MeldeBezBereich[5] = this.txtBez6.Text;
            GlobalFile.glbProject.MeldeBezBereich[6] = this.txtBez7.Text;
            GlobalFile.glbProject.MeldeBezBereich[7] = this.txtBez8.Text;
            GlobalFile.glbProject.MeldeVonZeile[4] = Conversions.ToInteger(this.txtVon5.Text);
            GlobalFile.glbProject.MeldeVonZeile[5] = Conversions.ToInteger(this.txtVon6.Text);
            GlobalFile.glbProject.MeldeVonZeile[6] = Conversions.ToInteger(this.txtVon7.Text);
            GlobalFile.glbProject.MeldeVonZeile[7] = Conversions.ToInteger(this.txtVon8.Text);
            GlobalFile.glbProject.MeldeBisZeile[4] = Conversions.ToInteger(this.txtBis5.Text);
            GlobalFile.glbProject.MeldeBisZeile[5] = Conversions.ToInteger(this.txtBis6.Text);
            GlobalFile.glbProject.MeldeBisZeile[6] = Conversions.ToInteger(this.txtBis7.Text);
            GlobalFile.glbProject.MeldeBisZeile[7] = Conversions.ToInteger(this.txtBis8.Text);

            GlobalFile.glbProject.MeldeBezBereich[8] = this.txtBez9.Text;
            GlobalFile.glbProject.MeldeBezBereich[9] = this.txtBez10.Text;
            GlobalFile.glbProject.MeldeBezBereich[10] = this.txtBez11.Text;
            GlobalFile.glbProject.MeldeBezBereich[11] = this.txtBez12.Text;
            GlobalFile.glbProject.MeldeVonZeile[8] = Conversions.ToInteger(this.txtVon9.Text);
            GlobalFile.glbProject.MeldeVonZeile[9] = Conversions.ToInteger(this.txtVon10.Text);
            GlobalFile.glbProject.MeldeVonZeile[10] = Conversions.ToInteger(this.txtVon11.Text);
            GlobalFile.glbProject.MeldeVonZeile[11] = Conversions.ToInteger(this.txtVon12.Text);
            GlobalFile.glbProject.MeldeBisZeile[8] = Conversions.ToInteger(this.txtBis9.Text);
            GlobalFile.glbProject.MeldeBisZeile[9] = Conversions.ToInteger(this.txtBis10.Text);
            GlobalFile.glbProject.MeldeBisZeile[10] = Conversions.ToInteger(this.txtBis11.Text);
            GlobalFile.glbProject.MeldeBisZeile[11] = Conversions.ToInteger(this.txtBis12.Text);

            GlobalFile.glbProject.MeldeBezBereich[12] = this.txtBez13.Text;
            GlobalFile.glbProject.MeldeBezBereich[13] = this.txtBez14.Text;
            GlobalFile.glbProject.MeldeBezBereich[14] = this.txtBez15.Text;
            GlobalFile.glbProject.MeldeBezBereich[15] = this.txtBez16.Text;
            GlobalFile.glbProject.MeldeVonZeile[12] = Conversions.ToInteger(this.txtVon13.Text);
            GlobalFile.glbProject.MeldeVonZeile[13] = Conversions.ToInteger(this.txtVon14.Text);
            GlobalFile.glbProject.MeldeVonZeile[14] = Conversions.ToInteger(this.txtVon15.Text);
            GlobalFile.glbProject.MeldeVonZeile[15] = Conversions.ToInteger(this.txtVon16.Text);
            GlobalFile.glbProject.MeldeBisZeile[12] = Conversions.ToInteger(this.txtBis13.Text);
            GlobalFile.glbProject.MeldeBisZeile[13] = Conversions.ToInteger(this.txtBis14.Text);
            GlobalFile.glbProject.MeldeBisZeile[14] = Conversions.ToInteger(this.txtBis15.Text);
            GlobalFile.glbProject.MeldeBisZeile[15] = Conversions.ToInteger(this.txtBis16.Text);

            // Vordergrund
            GlobalFile.glbProject.MeldeVGFarbe[0] = Color.FromArgb((int)(0 << 24), this.btnVg1.BackColor.B, this.btnVg1.BackColor.G, this.btnVg1.BackColor.R).ToArgb();
            GlobalFile.glbProject.MeldeVGFarbe[1] = Color.FromArgb((int)(0 << 24), this.btnVg2.BackColor.B, this.btnVg2.BackColor.G, this.btnVg2.BackColor.R).ToArgb();
            GlobalFile.glbProject.MeldeVGFarbe[2] = Color.FromArgb((int)(0 << 24), this.btnVg3.BackColor.B, this.btnVg3.BackColor.G, this.btnVg3.BackColor.R).ToArgb();
            GlobalFile.glbProject.MeldeVGFarbe[3] = Color.FromArgb((int)(0 << 24), this.btnVg4.BackColor.B, this.btnVg4.BackColor.G, this.btnVg4.BackColor.R).ToArgb();

            // Hintergrund
            GlobalFile.glbProject.MeldeHGFarbe[0] = Color.FromArgb((int)(0 << 24), this.btnHg1.BackColor.B, this.btnHg1.BackColor.G, this.btnHg1.BackColor.R).ToArgb();
            GlobalFile.glbProject.MeldeHGFarbe[1] = Color.FromArgb((int)(0 << 24), this.btnHg2.BackColor.B, this.btnHg2.BackColor.G, this.btnHg2.BackColor.R).ToArgb();
            GlobalFile.glbProject.MeldeHGFarbe[2] = Color.FromArgb((int)(0 << 24), this.btnHg3.BackColor.B, this.btnHg3.BackColor.G, this.btnHg3.BackColor.R).ToArgb();
            GlobalFile.glbProject.MeldeHGFarbe[3] = Color.FromArgb((int)(0 << 24), this.btnHg4.BackColor.B, this.btnHg4.BackColor.G, this.btnHg4.BackColor.R).ToArgb();

            // Vordergrund
            GlobalFile.glbProject.MeldeVGFarbe[4] = Color.FromArgb((int)(0 << 24), this.btnVg5.BackColor.B, this.btnVg5.BackColor.G, this.btnVg5.BackColor.R).ToArgb();
            GlobalFile.glbProject.MeldeVGFarbe[5] = Color.FromArgb((int)(0 << 24), this.btnVg6.BackColor.B, this.btnVg6.BackColor.G, this.btnVg6.BackColor.R).ToArgb();
            GlobalFile.glbProject.MeldeVGFarbe[6] = Color.FromArgb((int)(0 << 24), this.btnVg7.BackColor.B, this.btnVg7.BackColor.G, this.btnVg7.BackColor.R).ToArgb();
            GlobalFile.glbProject.MeldeVGFarbe[7] = Color.FromArgb((int)(0 << 24), this.btnVg8.BackColor.B, this.btnVg8.BackColor.G, this.btnVg8.BackColor.R).ToArgb();

            // Hintergrund
            GlobalFile.glbProject.MeldeHGFarbe[4] = Color.FromArgb((int)(0 << 24), this.btnHg5.BackColor.B, this.btnHg5.BackColor.G, this.btnHg5.BackColor.R).ToArgb();
            GlobalFile.glbProject.MeldeHGFarbe[5] = Color.FromArgb((int)(0 << 24), this.btnHg6.BackColor.B, this.btnHg6.BackColor.G, this.btnHg6.BackColor.R).ToArgb();
            GlobalFile.glbProject.MeldeHGFarbe[6] = Color.FromArgb((int)(0 << 24), this.btnHg7.BackColor.B, this.btnHg7.BackColor.G, this.btnHg7.BackColor.R).ToArgb();
            GlobalFile.glbProject.MeldeHGFarbe[7] = Color.FromArgb((int)(0 << 24), this.btnHg8.BackColor.B, this.btnHg8.BackColor.G, this.btnHg8.BackColor.R).ToArgb();

            // Vordergrund
            GlobalFile.glbProject.MeldeVGFarbe[8] = Color.FromArgb((int)(0 << 24), this.btnVg9.BackColor.B, this.btnVg9.BackColor.G, this.btnVg9.BackColor.R).ToArgb();
            GlobalFile.glbProject.MeldeVGFarbe[9] = Color.FromArgb((int)(0 << 24), this.btnVg10.BackColor.B, this.btnVg10.BackColor.G, this.btnVg10.BackColor.R).ToArgb();
            GlobalFile.glbProject.MeldeVGFarbe[10] = Color.FromArgb((int)(0 << 24), this.btnVg11.BackColor.B, this.btnVg11.BackColor.G, this.btnVg11.BackColor.R).ToArgb();
            GlobalFile.glbProject.MeldeVGFarbe[11] = Color.FromArgb((int)(0 << 24), this.btnVg12.BackColor.B, this.btnVg12.BackColor.G, this.btnVg12.BackColor.R).ToArgb();

            // Hintergrund
            GlobalFile.glbProject.MeldeHGFarbe[8] = Color.FromArgb((int)(0 << 24), this.btnHg9.BackColor.B, this.btnHg9.BackColor.G, this.btnHg9.BackColor.R).ToArgb();
            GlobalFile.glbProject.MeldeHGFarbe[9] = Color.FromArgb((int)(0 << 24), this.btnHg10.BackColor.B, this.btnHg10.BackColor.G, this.btnHg10.BackColor.R).ToArgb();
            GlobalFile.glbProject.MeldeHGFarbe[10] = Color.FromArgb((int)(0 << 24), this.btnHg11.BackColor.B, this.btnHg11.BackColor.G, this.btnHg11.BackColor.R).ToArgb();
            GlobalFile.glbProject.MeldeHGFarbe[11] = Color.FromArgb((int)(0 << 24), this.btnHg12.BackColor.B, this.btnHg12.BackColor.G, this.btnHg12.BackColor.R).ToArgb();

            // Vordergrund
            GlobalFile.glbProject.MeldeVGFarbe[12] = Color.FromArgb((int)(0 << 24), this.btnVg13.BackColor.B, this.btnVg13.BackColor.G, this.btnVg13.BackColor.R).ToArgb();
            GlobalFile.glbProject.MeldeVGFarbe[13] = Color.FromArgb((int)(0 << 24), this.btnVg14.BackColor.B, this.btnVg14.BackColor.G, this.btnVg14.BackColor.R).ToArgb();
            GlobalFile.glbProject.MeldeVGFarbe[14] = Color.FromArgb((int)(0 << 24), this.btnVg15.BackColor.B, this.btnVg15.BackColor.G, this.btnVg15.BackColor.R).ToArgb();
            GlobalFile.glbProject.MeldeVGFarbe[15] = Color.FromArgb((int)(0 << 24), this.btnVg16.BackColor.B, this.btnVg16.BackColor.G, this.btnVg16.BackColor.R).ToArgb();

            // Hintergrund
            GlobalFile.glbProject.MeldeHGFarbe[12] = Color.FromArgb((int)(0 << 24), this.btnHg13.BackColor.B, this.btnHg13.BackColor.G, this.btnHg13.BackColor.R).ToArgb();
            GlobalFile.glbProject.MeldeHGFarbe[13] = Color.FromArgb((int)(0 << 24), this.btnHg14.BackColor.B, this.btnHg14.BackColor.G, this.btnHg14.BackColor.R).ToArgb();
            GlobalFile.glbProject.MeldeHGFarbe[14] = Color.FromArgb((int)(0 << 24), this.btnHg15.BackColor.B, this.btnHg15.BackColor.G, this.btnHg15.BackColor.R).ToArgb();
            GlobalFile.glbProject.MeldeHGFarbe[15] = Color.FromArgb((int)(0 << 24), this.btnHg16.BackColor.B, this.btnHg16.BackColor.G, this.btnHg16.BackColor.R).ToArgb();
        }
        private void chkBox_Click(System.Object sender, System.EventArgs e)
        {
            if (sender is CheckBox)
            {
                CheckBox sBox = (CheckBox)sender;
                TextBox tBox = (TextBox)this.Controls.Find("txt" + sBox.Name.Substring(3, sBox.Name.Length - 3), true)[0];

                if (tBox != null)
                {
                    if (sBox.Checked == false)
                    {
                        if (tBox != null)
                        {
                            PVADR pvAdr = new PVADR(tBox.Text);
                            pvAdr.BitAnzahl = 0;
                            tBox.Text = pvAdr.ToString();
                        }
                    }
                    else
                    {
                        string CaseExpression = sBox.Name;
                        if (string.Compare(CaseExpression, "chkBildMeldung", false) == 0 | string.Compare(CaseExpression, "chkAkMeldung", false) == 0 | string.Compare(CaseExpression, "chkSammelAdr", false) == 0)
                        {
                            frmVDFGruppe pvForm = new frmVDFGruppe(new PVADR(tBox.Text), 2);
                            if (pvForm.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                            {
                                tBox.Text = pvForm.ActualPV.ToString();
                            }
                            else
                                sBox.Checked = false;
                            pvForm.Dispose();
                            pvForm = null;
                        }
                        else if (string.Compare(CaseExpression, "chkFernSammel", false) == 0)
                        {
                            frmVDFGruppe pvForm = new frmVDFGruppe(new PVADR(tBox.Text), 2);
                            if (pvForm.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                            {
                                // da es nur eine Gruppe ist, wird 
                                // diese genommen
                                tBox.Text = new PVADR(pvForm.ActualPV.GR, pvForm.ActualPV.PV, 0, 1, 0).ToString();
                            }
                            else
                            {
                                sBox.Checked = false;
                            }
                            pvForm.Dispose();
                            pvForm = null;
                        }
                        else if (string.Compare(CaseExpression, "chkMeldeBits", false) == 0)
                        {
                            frmVDFGruppe pvForm = new frmVDFGruppe(new PVRestrictions(OffsetMode.zeroOnly, BitCountMode.WordSelection), 1);
                            if (pvForm.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                            {
                                tBox.Text = pvForm.ActualPV.ToString();

                                if (this.chkQuittBits.Checked)
                                {
                                    PVADR pvAdr = new PVADR(this.txtQuittBits.Text);
                                    pvAdr.BitAnzahl = pvForm.ActualPV.BitAnzahl;
                                    this.txtQuittBits.Text = pvAdr.ToString();
                                }

                                if (this.chkRückAdr.Checked)
                                {
                                    PVADR pvAdr = new PVADR(this.txtRückAdr.Text);
                                    pvAdr.BitAnzahl = pvForm.ActualPV.BitAnzahl;
                                    this.txtRückAdr.Text = pvAdr.ToString();
                                }
                                if (pvForm.ActualPV.BitAnzahl == 0)
                                {
                                    sBox.Checked = false;
                                    this.chkRückAdr.Checked = false;
                                    this.chkQuittBits.Checked = false;
                                }
                            }
                            else
                            {
                                sBox.Checked = false;
                            }
                            pvForm.Dispose();
                            pvForm = null;
                        }
                        else if (string.Compare(CaseExpression, "chkQuittBits", false) == 0 | string.Compare(CaseExpression, "chkRückAdr", false) == 0)
                        {
                            frmVDFGruppe pvForm = new frmVDFGruppe(new PVADR(tBox.Text), 2);
                            if (pvForm.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                            {
                                // -> immer nur die Gruppe nehmen
                                PVADR newPV = new PVADR(pvForm.ActualPV.GR, pvForm.ActualPV.PV, 0, 0, 0);
                                PVADR tBoxPV = new PVADR(this.txtMeldeBits.Text);
                                if (tBoxPV.BitAnzahl > 0)
                                {
                                    newPV.BitAnzahl = tBoxPV.BitAnzahl;
                                }
                                tBox.Text = newPV.ToString();


                                if (newPV.BitAnzahl == 0)
                                    sBox.Checked = false;
                            }
                            else
                            {
                                sBox.Checked = false;
                            }
                            pvForm.Dispose();
                            pvForm = null;
                        }
                    }
                }
            }
        }

        private void btnMeldeTexte_Click(System.Object sender, System.EventArgs e)
        {
            PVADR pvAdr = new PVADR(this.txtMeldeBits.Text);
            var meldeTexteFrm = new frmMeldetexte(pvAdr);
            meldeTexteFrm.ShowDialog();
            meldeTexteFrm.Dispose();
            meldeTexteFrm = null;
            pvAdr = null;
        }
    }
}
