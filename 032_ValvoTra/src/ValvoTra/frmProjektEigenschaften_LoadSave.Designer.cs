using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public partial class frmProjektEigenschaften : System.Windows.Forms.Form
    {

        private void loadSettings()
        {
            if (cmbStartBild.Items.Count > 0)
            {
                if (cmbStartBild.FindString(Strings.Format(GlobalFile.glbProject.Startbild, "0000").ToString()) > -1)
                {
                    cmbStartBild.SelectedIndex = cmbStartBild.FindString(Strings.Format(GlobalFile.glbProject.Startbild, "0000").ToString());
                }
                else
                {
                    cmbStartBild.SelectedIndex = 0;
                }
            }

            nudIdleTime.Value = GlobalFile.glbProject.idlePictureTime;
            int index;
            if (cmbIdlePicture.Items.Count > 0)
            {
                index = cmbIdlePicture.FindString(Strings.Format(GlobalFile.glbProject.idlePictureNr, "0000"));
                if (index > -1 && index < cmbIdlePicture.Items.Count)
                {
                    cmbIdlePicture.SelectedIndex = index;
                }
                else
                {
                    cmbIdlePicture.SelectedIndex = 0;
                }
            }

            cmdSprache.Text = GlobalFile.MakeStringFromPV(GlobalFile.glbProject.Sprache_PV);

            txtTempOrdner.Text = GlobalFile.glbProject.TempOrd;
            if (GlobalFile.glbProject.SprachUmSchaltung == 1)
            {
                chkSprachUmschaltung.Checked = true;
            }

            if (GlobalFile.glbProject.PasswortVerwaltung == 1)
            {
                chkPasswortVerwaltung.Checked = true;
            }

            if (GlobalFile.glbProject.Rezept == 1)
            {
                chkRezeptur.Checked = true;
            }

            if (GlobalFile.glbProject.Proto == 1)
            {
                chkProtokollierung.Checked = true;
            }

            if (GlobalFile.glbProject.Melde == 1)
            {
                chkMeldeSystem.Checked = true;
            }

            if (GlobalFile.glbProject.Hardcopy == 1)
            {
                chkHardCopy.Checked = true;
            }

            if (GlobalFile.glbProject.Systemtakt < 1)
            {
                nudCALROZOTakt.Value = 1m;
            }
            else if (GlobalFile.glbProject.Systemtakt > 999)
            {
                nudCALROZOTakt.Value = 999m;
            }
            else
            {
                nudCALROZOTakt.Value = GlobalFile.glbProject.Systemtakt;
            }

            if (GlobalFile.glbProject.WinMenüSperren == 1)
            {
                chkWinSperren.Checked = true;
            }

            if (GlobalFile.glbProject.MehrfachInstanzen == 1)
            {
                chkMehrfachInstanzen.Checked = true;
            }

            if (GlobalFile.glbProject.Scripte == 1)
            {
                chkScriptEngine.Checked = true;
            }

            if (GlobalFile.glbProject.VDFSichern == 1)
            {
                chkSaveVDF.Checked = true;
            }

            if (GlobalFile.glbProject.SymboleEntladen == 1)
            {
                chkSymbolsUnload.Checked = true;
            }
            else
            {
                chkSymbolsUnload.Checked = false;
            }

            if ((GlobalFile.glbProject.useInfoText & 1) != 0)
            {
                chkInfoTexte.Checked = true;
            }
            else
            {
                chkInfoTexte.Checked = false;
            }

            if ((GlobalFile.glbProject.useInfoText & 2) != 0)
            {
                chkInfoTextePlusGlobalNamen.Checked = true;
            }
            else
            {
                chkInfoTextePlusGlobalNamen.Checked = false;
            }

            if (GlobalFile.glbProject.useAdminTool == 1)
            {
                chkAdminTool.Checked = true;
            }
            else
            {
                chkAdminTool.Checked = false;
            }

            if (GlobalFile.glbProject.markInvalidOnlineValues == 1)
            {
                chkInvalidOnlineValues.Checked = true;
            }
            else
            {
                chkInvalidOnlineValues.Checked = false;
            }

            if (GlobalFile.glbProject.logoutUser == 1)
            {
                chkLogoutUser.Checked = true;
            }
            else
            {
                chkLogoutUser.Checked = false;
            }

            if (GlobalFile.glbProject.FB == 0)
            {
                chkFB.Checked = false;
            }
            else
            {
                chkFB.Checked = true;
            }

            switch (GlobalFile.glbProject.CALROZOVersion)
            {
                case GlobalFile.enuProjectVersions.CALLARO_PPRO_NET:
                case GlobalFile.enuProjectVersions.CALLARO_SERVER_NET:
                case GlobalFile.enuProjectVersions.CALLARO_EMBEDDED_NET:
                    {
                        if (GlobalFile.glbProject.SpeechRecognition == 0)
                        {
                            chkSprachEingabe.Checked = false;
                        }
                        else
                        {
                            chkSprachEingabe.Checked = true;
                        }

                        chkSprachEingabe.Visible = true;
                        btnSprachEingabe.Visible = true;
                        break;
                    }

                default:
                    {
                        chkSprachEingabe.Visible = false;
                        btnSprachEingabe.Visible = false;
                        break;
                    }
            }

            if (GlobalFile.glbProject.Idle_Blocker == 0)
            {
                chkIdleBlocker.Checked = false;
            }
            else
            {
                chkIdleBlocker.Checked = true;
            }

            if (GlobalFile.glbProject.MenueInActive == 0)
            {
                chkMenueInActive.Checked = false;
            }
            else
            {
                chkMenueInActive.Checked = true;
            }

            if (GlobalFile.glbProject.GSM_Receive == 0)
            {
                frmOption_chk_GSM_Receive.Checked = false;
                Btn_GSM_Liste.Enabled = false;
                txtGSM_MODEM_confirmation.Enabled = false;
                Label36.Enabled = false;
            }
            else
            {
                frmOption_chk_GSM_Receive.Checked = true;
                Btn_GSM_Liste.Enabled = true;
                txtGSM_MODEM_confirmation.Enabled = true;
                Label36.Enabled = true;
            }

            txtBez.Text = GlobalFile.glbProject.Info_Bezeichnung;
            txtFirma.Text = GlobalFile.glbProject.Info_Firma;
            txtSitz.Text = GlobalFile.glbProject.Info_Sitz;
            txtName.Text = GlobalFile.glbProject.Info_Name;
            lblTagMonat.Text = GlobalFile.MakeStringFromPV(GlobalFile.glbProject.TagMon);
            lblStundeMinute.Text = GlobalFile.MakeStringFromPV(GlobalFile.glbProject.StdMin);
            if (GlobalFile.glbProject.Zeit_VDF_REMOTE == 1)
            {
                rdbRemoteToVDF.Checked = true;
            }
            else
            {
                rdbVDFToRemote.Checked = true;
            }

            txtLogOrdner.Text = GlobalFile.glbProject.LOG_Kat;
            if ((GlobalFile.glbProject.Sys_LOG & 1) != 0)
            {
                chkSystemLog.Checked = true;
            }

            if ((GlobalFile.glbProject.Bedien_LOG & 1) != 0)
            {
                chkBedienerLog.Checked = true;
            }

            if ((GlobalFile.glbProject.Sys_LOG & 4) != 0)
            {
                rdbLOGDBConnection.Checked = true;
            }
            else if ((GlobalFile.glbProject.Sys_LOG & 2) != 0)
            {
                rdbLOGMGD.Checked = true;
            }
            else
            {
                rdbLOGASCII.Checked = true;
            }

            if (GlobalFile.glbProject.LOG_DBConnection is not null && Operators.CompareString(GlobalFile.glbProject.LOG_DBConnection, string.Empty, false) != 0
                        && cmbSysLogDB.Items is not null && cmbSysLogDB.Items.Count > 0)
            {
                int loopTo = cmbSysLogDB.Items.Count - 1;
                for (int i = 0; i <= loopTo; i++)
                {
                    if (cmbSysLogDB.Items[i] is not null && string.Compare(GlobalFile.glbProject.LOG_DBConnection, cmbSysLogDB.Items[i].ToString(), true) == 0)
                    {
                        cmbSysLogDB.SelectedIndex = i;
                        break;
                    }
                }
            }

            if (GlobalFile.glbProject.KleineStatusleiste > 0 && GlobalFile.glbProject.KleineStatusleiste != 2)
            {
                chkStatusLeiste.Checked = true;
                lblShortCut.Enabled = true;
                btnShortCut.Enabled = true;
            }
            else
            {
                chkStatusLeiste.Checked = false;
                lblShortCut.Enabled = false;
                btnShortCut.Enabled = false;
            }

            if (GlobalFile.glbProject.OhneStatusleiste > 0)
            {
                chkOhneStatusleiste.Checked = true;
            }
            else
            {
                chkOhneStatusleiste.Checked = false;
            }

            btnShortCut.Text = GlobalFile.glbProject.Tastenkombination_StatusLeiste.TrimEnd('\0');
            if (GlobalFile.glbProject.Layer_PV.BitAnzahl > 0)
            {
                chkLayer.Checked = true;
            }
            else
            {
                chkLayer.Checked = false;
            }

            if (GlobalFile.glbProject.VDF_Remanent != 0)
            {
                chkVDFRemanent.Checked = true;
            }
            else
            {
                chkVDFRemanent.Checked = false;
            }

            if (GlobalFile.glbProject.EingaberahmenUnSichtbar != 0)
            {
                chkEingabeRahmen.Checked = true;
            }
            else
            {
                chkEingabeRahmen.Checked = false;
            }

            if (GlobalFile.glbProject.HideMouse != 0)
            {
                chkHideMouse.Checked = true;
            }
            else
            {
                chkHideMouse.Checked = false;
            }

            chkWindowMode.Checked = !(GlobalFile.glbProject.WindowMode == 0);
            if (_vtp.Name is not null && Operators.CompareString(_vtp.Name, string.Empty, false) != 0)
            {
                if (cmbZielsysteme.Items is not null && cmbZielsysteme.Items.Count > 0)
                {
                    int loopTo1 = cmbZielsysteme.Items.Count - 1;
                    for (int i = 0; i <= loopTo1; i++)
                    {
                        if (cmbZielsysteme.Items[i] is VTP)
                        {
                            VTP vtpItem = (VTP)cmbZielsysteme.Items[i];
                            if (vtpItem.Name is not null && Operators.CompareString(vtpItem.Name, string.Empty, false) != 0 && string.Compare(vtpItem.Name.Trim(), _vtp.Name.Trim(), false) == 0)
                            {
                                cmbZielsysteme.SelectedIndex = i;
                                break;
                            }
                        }
                    }
                }
            }
            else if (cmbZielsysteme.Items is not null && cmbZielsysteme.Items.Count > 0 && cmbZielsysteme.Items[0] is string)
            {
                cmbZielsysteme.SelectedIndex = 0;
            }

            if (_vtp.Auflösung is not null && Operators.CompareString(_vtp.Auflösung, string.Empty, false) != 0)
            {
                _resolutionChangedByTargetDevice = true;
                var resolutionSplit = _vtp.Auflösung.Split('x');
                if (resolutionSplit is not null && resolutionSplit.Length == 2)
                {
                    if (int.TryParse(resolutionSplit[0], out int newX))
                    {
                        txtResolutionX.Text = newX.ToString();
                    }

                    if (int.TryParse(resolutionSplit[1], out int newY))
                    {
                        txtResolutionY.Text = newY.ToString();
                    }
                }

                resolutionSplit = null;
                _resolutionChangedByTargetDevice = true;
            }
            else if (GlobalFile.glbProject.defaultPictureSize is not null && Operators.CompareString(GlobalFile.glbProject.defaultPictureSize, string.Empty, false) != 0)
            {
                var resolutionSplit = GlobalFile.glbProject.defaultPictureSize.Split('x');
                if (resolutionSplit is not null && resolutionSplit.Length == 2)
                {
                    if (int.TryParse(resolutionSplit[0], out int newX))
                    {
                        txtResolutionX.Text = newX.ToString();
                    }

                    if (int.TryParse(resolutionSplit[1], out int newY))
                    {
                        txtResolutionY.Text = newY.ToString();
                    }
                }

                resolutionSplit = null;
            }
            else
            {
                txtResolutionX.Text = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width.ToString();
                txtResolutionY.Text = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height.ToString();
            }

            switch (GlobalFile.glbProject.CALROZOVersion)
            {
                case GlobalFile.enuProjectVersions.CALLARO_PROCESSCONTROL_NET:
                    {
                        rdbCALROZODotNetCompactPlus.Checked = true;
                        break;
                    }

                case GlobalFile.enuProjectVersions.CALLARO_PPRO_NET:
                    {
                        rdbCALROZODotNetPro.Checked = true;
                        break;
                    }

                case GlobalFile.enuProjectVersions.CALLARO_EXPERT_NET:
                    {
                        rdbCALROZODotNetLight.Checked = true;
                        break;
                    }

                case GlobalFile.enuProjectVersions.CALLARO_SERVER_NET:
                    {
                        rdbCALROZODotNetServer.Checked = true;
                        break;
                    }

                case GlobalFile.enuProjectVersions.CALLARO_EMBEDDED_NET:
                    {
                        rdbCALROZODotNet_EMBEDDED_C.Checked = true;
                        break;
                    }

                default:
                    {
                        rdbCALROZODotNetPro.Checked = true;
                        break;
                    }
            }

            nudSprachen.Value = GlobalFile.glbProject.LanguageCount;
            int loopTo2 = GlobalFile.glbProject.LanguageCount - 1;
            for (int i = 0; i <= loopTo2; i++)
            {
                if (GlobalFile.glbProject.RemoteZusatz[i].Trim().Length > 0)
                {
                    dgvFonts[0, i].Value = GlobalFile.glbProject.RemoteZusatz[i].Trim();
                    try
                    {
                        var istyle = new System.Windows.Forms.DataGridViewCellStyle();
                        istyle.Font = new System.Drawing.Font(GlobalFile.glbProject.RemoteZusatz[i].Trim(), 12f, System.Drawing.FontStyle.Regular);
                        dgvFonts.Rows[i].Cells[0].Style = istyle;
                    }
                    catch (Exception ex)
                    {
                        ProjectData.SetProjectError(ex);
                        var ex2 = ex;
                        ProjectData.ClearProjectError();
                    }
                }

                if (dgvFonts[0, i].Value is null)
                {
                    dgvFonts[0, i].Value = "";
                }
            }

            dgvFonts["clmActive", GlobalFile.glbProject.AktuelleSprache].Value = true;

            lblBildToVDF.Text = GlobalFile.MakeStringFromPV(GlobalFile.glbProject.BildNr_PV);
            lblRemoteBild.Text = GlobalFile.MakeStringFromPV(GlobalFile.glbProject.RemoteBildNr_PV);
            lblFeldNrVDF.Text = GlobalFile.MakeStringFromPV(GlobalFile.glbProject.FeldNR_PV);
            lblSysTimerVDF.Text = GlobalFile.MakeStringFromPV(GlobalFile.glbProject.SystemTimer_PV);
            lblVDFRefresh.Text = GlobalFile.MakeStringFromPV(GlobalFile.glbProject.VDF_Auffrischen_PV);
            lblSysEvents.Text = GlobalFile.MakeStringFromPV(GlobalFile.glbProject.Systemereignisse_PV);
            lblLayer.Text = GlobalFile.MakeStringFromPV(GlobalFile.glbProject.Layer_PV);
            switch (GlobalFile.glbProject.CALROZOVersion)
            {
                case GlobalFile.enuProjectVersions.CALLARO_PROCESSCONTROL_NET:
                    {
                        rdbCALROZODotNetCompactPlus.Checked = true;
                        break;
                    }

                case GlobalFile.enuProjectVersions.CALLARO_PPRO_NET:
                    {
                        rdbCALROZODotNetPro.Checked = true;
                        break;
                    }

                case GlobalFile.enuProjectVersions.CALLARO_EXPERT_NET:
                    {
                        rdbCALROZODotNetLight.Checked = true;
                        break;
                    }

                case GlobalFile.enuProjectVersions.CALLARO_SERVER_NET:
                    {
                        rdbCALROZODotNetServer.Checked = true;
                        break;
                    }

                case GlobalFile.enuProjectVersions.CALLARO_EMBEDDED_NET:
                    {
                        rdbCALROZODotNet_EMBEDDED_C.Checked = true;
                        break;
                    }

                default:
                    {
                        rdbCALROZODotNetPro.Checked = true; // Default to CALLARO_PPRO_NET
                        break;
                    }
            }

            loadVisAMVOKINI();
            loadMessagingSettings();
            txtSysPass.Text = GlobalFile.glbProject.PassWort[8];
        }

        private void loadVisAMVOKINI()
        {
            string _f = null;
            System.IO.FileStream _iniFile = null;
            byte[] _b;
            try
            {
                if (System.IO.File.Exists(System.IO.Path.Combine(GlobalFile.glbProject.Path, "VisAMVOK.ini")))
                {
                    _f = System.IO.Path.Combine(GlobalFile.glbProject.Path, "VisAMVOK.ini");
                }
                else if (System.IO.File.Exists(System.IO.Path.Combine(GlobalFile.SysPath, "VisAMVOK.ini")))
                {
                    _f = System.IO.Path.Combine(GlobalFile.SysPath, "VisAMVOK.ini");
                }

                if (_f is not null && Operators.CompareString(_f, string.Empty, false) != 0 && System.IO.File.Exists(_f))
                {
                    _iniFile = new System.IO.FileStream(_f, System.IO.FileMode.Open, System.IO.FileAccess.Read);
                    if (_iniFile.Length > 0L)
                    {
                        _b = new byte[(int)(_iniFile.Length - 1L) + 1];
                        _iniFile.Read(_b, 0, (int)_iniFile.Length);
                        txtCALROZOProperties.Text = System.Text.Encoding.Default.GetString(_b).TrimEnd(new char[0]);
                    }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception ex2 = ex;
                GlobalFile.WriteToErrorLog(ex2.ToString());
                Interaction.MsgBox(ex2.ToString());
                ProjectData.ClearProjectError();
            }
            finally
            {
                _b = null;
                _f = null;
                if (_iniFile is not null)
                {
                    _iniFile.Close();
                    _iniFile.Dispose();
                    _iniFile = null;
                }
            }
        }

        private void saveVisAMVOKINI()
        {
            string _f = null;
            System.IO.FileStream _iniFile = null;
            byte[] _b;
            try
            {
                _f = System.IO.Path.Combine(GlobalFile.glbProject.Path, "VisAMVOK.ini");
                _iniFile = new System.IO.FileStream(_f, System.IO.FileMode.Create, System.IO.FileAccess.Write);
                _b = System.Text.Encoding.Default.GetBytes(txtCALROZOProperties.Text.Trim());
                _iniFile.Write(_b, 0, _b.Length);
                _b = null;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception ex2 = ex;
                GlobalFile.WriteToErrorLog(ex2.ToString());
                Interaction.MsgBox(ex2.ToString());
                ProjectData.ClearProjectError();
            }
            finally
            {
                _b = null;
                _f = null;
                if (_iniFile is not null)
                {
                    _iniFile.Close();
                    _iniFile.Dispose();
                    _iniFile = null;
                }
            }
        }

        private void saveMessagingSettings()
        {
            string _f = null;
            var _iniFile = (System.IO.StreamWriter)null;
            try
            {
                _f = System.IO.Path.Combine(GlobalFile.glbProject.Path, "LORBEVEX.INI");
                _iniFile = new System.IO.StreamWriter(_f, false, System.Text.Encoding.Default);
                _iniFile.WriteLine();
                if (cmbCOM.SelectedIndex >= 0)
                {
                    _iniFile.WriteLine(cmbCOM.SelectedIndex + 1);
                }
                else
                {
                    _iniFile.WriteLine("1");
                }

                _iniFile.WriteLine(cmbSpeed.Text);
                _iniFile.WriteLine();
                _iniFile.WriteLine(txtServer.Text);
                _iniFile.WriteLine();
                _iniFile.WriteLine();
                _iniFile.WriteLine(txtSMTPServer.Text);
                _iniFile.WriteLine(txtSender.Text);
                _iniFile.WriteLine(txtSubject.Text);
                _iniFile.WriteLine(txtPOPServer.Text);
                _iniFile.WriteLine(txtPOPUser.Text);
                _iniFile.WriteLine(txtPOPPass.Text);
                _iniFile.WriteLine("KEINE (LAN-Verbindung)");
                _iniFile.WriteLine();
                _iniFile.WriteLine();
                _iniFile.WriteLine(txtModem.Text);
                _iniFile.WriteLine(txtDialSeq.Text);
                _iniFile.WriteLine(txtHangUp.Text);
                if (chkNebenstelle.Checked)
                {
                    _iniFile.WriteLine("1");
                }
                else
                {
                    _iniFile.WriteLine("0");
                }

                _iniFile.WriteLine(txtNebenstelle.Text);
                _iniFile.WriteLine("-1");
                _iniFile.WriteLine();
                _iniFile.WriteLine();
                _iniFile.WriteLine();
                _iniFile.WriteLine();
                _iniFile.WriteLine();
                _iniFile.WriteLine();
                _iniFile.WriteLine();
                _iniFile.WriteLine();
                _iniFile.WriteLine();
                _iniFile.WriteLine();
                if (chkESMTP.Checked)
                {
                    _iniFile.WriteLine("1");
                }
                else
                {
                    _iniFile.WriteLine("0");
                }

                _iniFile.WriteLine(txtGSM_MODEM_Address.Text);
                _iniFile.WriteLine(txtGSM_MODEM_Port.Text);
                _iniFile.WriteLine(txtGSM_MODEM_Init1.Text);
                _iniFile.WriteLine(txtGSM_MODEM_Init2.Text);
                _iniFile.WriteLine(txtGSM_MODEM_Dial.Text);
                _iniFile.WriteLine(txtGSM_MODEM_HangUp.Text);
                _iniFile.WriteLine(txtGSM_MODEM_Credit_Balance.Text);
                _iniFile.WriteLine(txtGSM_MODEM_field_intensity.Text);
                _iniFile.WriteLine(txtGSM_MODEM_confirmation.Text);
                if (frmOption_chk_GSM_Check4Balance.Checked)
                {
                    _iniFile.WriteLine("1");
                }
                else
                {
                    _iniFile.WriteLine("0");
                }

                if (chkUseSSL.Checked)
                {
                    _iniFile.WriteLine("1");
                }
                else
                {
                    _iniFile.WriteLine("0");
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception ex2 = ex;
                GlobalFile.WriteToErrorLog(ex2.ToString());
                ProjectData.ClearProjectError();
            }
            finally
            {
                _f = null;
                if (_iniFile is not null)
                {
                    _iniFile.Close();
                    _iniFile.Dispose();
                    _iniFile = null;
                }
            }
        }

        private void loadMessagingSettings()
        {
            int cnt = 0;
            string _f = null;
            string line = null;
            System.IO.StreamReader _iniFile = null;
            try
            {
                _f = System.IO.Path.Combine(GlobalFile.glbProject.Path, "LORBEVEX.INI");
                if (System.IO.File.Exists(_f))
                {
                    _iniFile = new System.IO.StreamReader(_f, System.Text.Encoding.Default);
                    while ((_iniFile.Peek() > -1) & (cnt <= 43))
                    {
                        line = _iniFile.ReadLine();
                        int legacyComPort;
                        switch (cnt - 1)
                        {
                            case 0:
                            {
                                if (line is not null)
                                {
                                    if (int.TryParse(line.Trim(), out legacyComPort))
                                    {
                                        legacyComPort = checked(legacyComPort - 1);
                                        if (legacyComPort >= 0 && legacyComPort < cmbCOM.Items.Count)
                                        {
                                            cmbCOM.SelectedIndex = legacyComPort;
                                        }
                                    }
                                }

                                if (cmbCOM.SelectedIndex < 0)
                                {
                                    cmbCOM.SelectedIndex = 0;
                                }
                                else
                                {
                                }

                                break;
                            }

                            case 1:
                            {
                                if (line is not null)
                                {
                                    line = line.Trim();
                                    if (cmbSpeed.Items.IndexOf(line) >= 0)
                                    {
                                        cmbSpeed.SelectedIndex = cmbSpeed.Items.IndexOf(line);
                                    }
                                    else
                                    {
                                        cmbSpeed.SelectedIndex = 4;
                                    }
                                }
                                else
                                {
                                }

                                break;
                            }

                            case 2:
                            {
                                break;
                            }

                            case 3:
                            {
                                if (line is not null)
                                {
                                    txtServer.Text = line.Trim();
                                }
                                else
                                {
                                }

                                break;
                            }

                            case 4:
                            {
                                break;
                            }

                            case 5:
                            {
                                break;
                            }

                            case 6:
                            {
                                if (line is not null)
                                {
                                    txtSMTPServer.Text = line.Trim();
                                }
                                else
                                {
                                }

                                break;
                            }

                            case 7:
                            {
                                if (line is not null)
                                {
                                    txtSender.Text = line.Trim();
                                }
                                else
                                {
                                }

                                break;
                            }

                            case 8:
                            {
                                if (line is not null)
                                {
                                    txtSubject.Text = line.Trim();
                                }
                                else
                                {
                                }

                                break;
                            }

                            case 9:
                            {
                                if (line is not null)
                                {
                                    txtPOPServer.Text = line.Trim();
                                }
                                else
                                {
                                }

                                break;
                            }

                            case 10:
                            {
                                if (line is not null)
                                {
                                    txtPOPUser.Text = line.Trim();
                                }
                                else
                                {
                                }

                                break;
                            }

                            case 11:
                            {
                                if (line is not null)
                                {
                                    txtPOPPass.Text = line.Trim();
                                }
                                else
                                {
                                }

                                break;
                            }

                            case 12:
                            {
                                break;
                            }

                            case 13:
                            {
                                break;
                            }

                            case 14:
                            {
                                break;
                            }

                            case 15:
                            {
                                if (line is not null)
                                {
                                    txtModem.Text = line.Trim();
                                }
                                else
                                {
                                }

                                break;
                            }

                            case 16:
                            {
                                if (line is not null)
                                {
                                    txtDialSeq.Text = line.Trim();
                                }
                                else
                                {
                                }

                                break;
                            }

                            case 17:
                            {
                                if (line is not null)
                                {
                                    txtHangUp.Text = line.Trim();
                                }
                                else
                                {
                                }

                                break;
                            }

                            case 18:
                            {
                                if (line is not null && int.TryParse(line.Trim(), out int _nebenstellenWahl))
                                {
                                    chkNebenstelle.Checked = _nebenstellenWahl > 0;
                                }
                                else
                                {
                                }

                                break;
                            }

                            case 19:
                            {
                                if (line is not null)
                                {
                                    txtNebenstelle.Text = line.Trim();
                                }
                                else
                                {
                                }

                                break;
                            }

                            case 20:
                            {
                                break;
                            }

                            case 21:
                            {
                                break;
                            }

                            case 22:
                            {
                                break;
                            }

                            case 23:
                            {
                                break;
                            }

                            case 24:
                            {
                                break;
                            }

                            case 25:
                            {
                                break;
                            }

                            case 26:
                            {
                                break;
                            }

                            case 27:
                            {
                                break;
                            }

                            case 28:
                            {
                                break;
                            }

                            case 29:
                            {
                                break;
                            }

                            case 30:
                            {
                                break;
                            }

                            case 31:
                            {
                                if (line is not null && int.TryParse(line.Trim(), out int _esmtpWahl))
                                {
                                    chkESMTP.Checked = _esmtpWahl > 0;
                                }
                                else
                                {
                                }

                                break;
                            }

                            case 32:
                            {
                                if (line is not null)
                                {
                                    txtGSM_MODEM_Address.Text = line.Trim();
                                }
                                else
                                {
                                }

                                break;
                            }

                            case 33:
                            {
                                if (line is not null)
                                {
                                    txtGSM_MODEM_Port.Text = line.Trim();
                                }
                                else
                                {
                                }

                                break;
                            }

                            case 34:
                            {
                                if (line is not null)
                                {
                                    txtGSM_MODEM_Init1.Text = line.Trim();
                                }
                                else
                                {
                                }

                                break;
                            }

                            case 35:
                            {
                                if (line is not null)
                                {
                                    txtGSM_MODEM_Init2.Text = line.Trim();
                                }
                                else
                                {
                                }

                                break;
                            }

                            case 36:
                            {
                                if (line is not null)
                                {
                                    txtGSM_MODEM_Dial.Text = line.Trim();
                                }
                                else
                                {
                                }

                                break;
                            }

                            case 37:
                            {
                                if (line is not null)
                                {
                                    txtGSM_MODEM_HangUp.Text = line.Trim();
                                }
                                else
                                {
                                }

                                break;
                            }

                            case 38:
                            {
                                if (line is not null)
                                {
                                    txtGSM_MODEM_Credit_Balance.Text = line.Trim();
                                }
                                else
                                {
                                }

                                break;
                            }

                            case 39:
                            {
                                if (line is not null)
                                {
                                    txtGSM_MODEM_field_intensity.Text = line.Trim();
                                }
                                else
                                {
                                }

                                break;
                            }

                            case 40:
                            {
                                if (line is not null)
                                {
                                    txtGSM_MODEM_confirmation.Text = line.Trim();
                                }
                                else
                                {
                                }

                                break;
                            }

                            case 41:
                            {
                                if (line is not null)
                                {
                                    if (line is not null && int.TryParse(line.Trim(), out int _GSMcheck4Balance))
                                    {
                                        frmOption_chk_GSM_Check4Balance.Checked = _GSMcheck4Balance > 0;
                                    }
                                }
                                else
                                {
                                }

                                break;
                            }

                            case 42:
                            {
                                if (line is not null && int.TryParse(line.Trim(), out int _sslWahl))
                                {
                                    chkUseSSL.Checked = _sslWahl > 0;
                                }

                                break;
                            }
                        }

                        cnt = checked(cnt + 1);
                    }

                    if (txtGSM_MODEM_Port.Text.Length < 1)
                        txtGSM_MODEM_Port.Text = "10001";
                    if (txtGSM_MODEM_Init1.Text.Length < 1)
                        txtGSM_MODEM_Init1.Text = "AT+CPIN?";
                    if (txtGSM_MODEM_Init2.Text.Length < 1)
                        txtGSM_MODEM_Init2.Text = "AT+CMGF=1<CR>AT+CSMP=17,167,0,17";
                    if (txtGSM_MODEM_Dial.Text.Length < 1)
                        txtGSM_MODEM_Dial.Text = "AT+CMGS=";
                    if (txtGSM_MODEM_Credit_Balance.Text.Length < 1)
                        txtGSM_MODEM_Credit_Balance.Text = "AT+CUSD=1,\"*100#\"";
                    if (txtGSM_MODEM_field_intensity.Text.Length < 1)
                        txtGSM_MODEM_field_intensity.Text = "";
                    if (txtGSM_MODEM_confirmation.Text.Length < 1)
                        txtGSM_MODEM_confirmation.Text = "CALLARO OK :)";
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception ex2 = ex;
                GlobalFile.WriteToErrorLog(ex2.ToString());
                ProjectData.ClearProjectError();
            }
            finally
            {
                _f = null;
                line = null;
                if (_iniFile is not null)
                {
                    _iniFile.Close();
                    _iniFile.Dispose();
                    _iniFile = null;
                }
            }
        }

        private void CALROZOSettingsChanged(object sender, EventArgs e)
        {
            _calrozoSettingsChanged = true;
            SetLogStatus();
        }
    }
}
