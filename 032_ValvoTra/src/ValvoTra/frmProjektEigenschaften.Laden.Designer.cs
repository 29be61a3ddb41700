using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Windows.Forms;
using Microsoft.CSharp;

namespace ValvoTra
{
    [DesignerGenerated()]
    public partial class frmProjektEigenschaften : System.Windows.Forms.Form
    {
        private System.Windows.Forms.Button _Btn_GSM_Liste;
        private System.Windows.Forms.Button _Button2;
        private System.Windows.Forms.CheckBox _CheckBox1;
        private System.Windows.Forms.CheckBox _CheckBox2;
        private System.Windows.Forms.CheckBox _CheckBox3;
        private System.Windows.Forms.CheckBox _CheckBox4;
        private System.Windows.Forms.CheckBox _CheckBox5;
        private System.Windows.Forms.CheckBox _CheckBox6;
        private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn1;
        private System.Windows.Forms.GroupBox _GroupBox1;
        private System.Windows.Forms.GroupBox _GroupBox2;
        private System.Windows.Forms.Label _Label1;
        private System.Windows.Forms.Label _Label13;
        private System.Windows.Forms.Label _Label14;
        private System.Windows.Forms.Label _Label15;
        private System.Windows.Forms.Label _Label16;
        private System.Windows.Forms.Label _Label19;
        private System.Windows.Forms.Label _Label20;
        private System.Windows.Forms.Label _Label22;
        private System.Windows.Forms.Label _Label24;
        private System.Windows.Forms.Label _Label25;
        private System.Windows.Forms.Label _Label27;
        private System.Windows.Forms.Label _Label29;
        private System.Windows.Forms.Label _Label3;
        private System.Windows.Forms.Label _Label30;
        private System.Windows.Forms.Label _Label31;
        private System.Windows.Forms.Label _Label32;
        private System.Windows.Forms.Label _Label33;
        private System.Windows.Forms.Label _Label34;
        private System.Windows.Forms.Label _Label35;
        private System.Windows.Forms.Label _Label36;
        private System.Windows.Forms.Label _Label37;
        private System.Windows.Forms.Label _Label6;
        private System.Windows.Forms.Panel _Panel1;
        private System.Windows.Forms.Panel _Panel2;
        private System.Windows.Forms.Button _btnSprachEingabe;
        private System.Windows.Forms.Button _btnSpracheFontKopieren;
        private System.Windows.Forms.Button _btnStyle;
        private System.Windows.Forms.CheckBox _chkESMTP;
        private System.Windows.Forms.CheckBox _chkEingabeRahmen;
        private System.Windows.Forms.CheckBox _chkFB;
        private System.Windows.Forms.CheckBox _chkHideMouse;
        private System.Windows.Forms.CheckBox _chkIdleBlocker;
        private System.Windows.Forms.CheckBox _chkInfoTextePlusGlobalNamen;
        private System.Windows.Forms.CheckBox _chkInvalidOnlineValues;
        private System.Windows.Forms.CheckBox _chkLayer;
        private System.Windows.Forms.CheckBox _chkLogoutUser;
        private System.Windows.Forms.CheckBox _chkMenueInActive;
        private System.Windows.Forms.CheckBox _chkNebenstelle;
        private System.Windows.Forms.CheckBox _chkOhneStatusleiste;
        private System.Windows.Forms.CheckBox _chkSprachEingabe;
        private System.Windows.Forms.CheckBox _chkUseSSL;
        private System.Windows.Forms.CheckBox _chkVDFRemanent;
        private System.Windows.Forms.CheckBox _chkWindowMode;
        private System.Windows.Forms.DataGridViewCheckBoxColumn _clmActive;
        private System.Windows.Forms.DataGridViewTextBoxColumn _clmSchrift;
        private System.Windows.Forms.ComboBox _cmbCOM;
        private System.Windows.Forms.ComboBox _cmbIdlePicture;
        private System.Windows.Forms.ComboBox _cmbSpeed;
        private System.Windows.Forms.ComboBox _cmbStyle;
        private System.Windows.Forms.ComboBox _cmbSysLogDB;
        private System.Windows.Forms.ComboBox _cmbZielsysteme;
        private System.Windows.Forms.CheckBox _frmOption_chk_GSM_Check4Balance;
        private System.Windows.Forms.CheckBox _frmOption_chk_GSM_Receive;
        private System.Windows.Forms.GroupBox _grpCALROZOSettings;
        private System.Windows.Forms.GroupBox _grpEMAIL;
        private System.Windows.Forms.GroupBox _grpFunctions;
        private System.Windows.Forms.GroupBox _grpGeneral;
        private System.Windows.Forms.GroupBox _grpOptions;
        private System.Windows.Forms.GroupBox _grpProjectInfo;
        private System.Windows.Forms.GroupBox _grpSMS;
        private System.Windows.Forms.Label _lblCALROZOVersion;
        private System.Windows.Forms.Label _lblCOM;
        private System.Windows.Forms.Label _lblDialSeq;
        private System.Windows.Forms.Label _lblHangUp;
        private System.Windows.Forms.Label _lblIdle1;
        private System.Windows.Forms.Label _lblIdle2;
        private System.Windows.Forms.Label _lblLayer;
        private System.Windows.Forms.Label _lblMaxTriesEMAIL;
        private System.Windows.Forms.Label _lblModem;
        private System.Windows.Forms.Label _lblPOPPass;
        private System.Windows.Forms.Label _lblPOPServer;
        private System.Windows.Forms.Label _lblPOPUser;
        private System.Windows.Forms.Label _lblResolution;
        private System.Windows.Forms.Label _lblSMTPServer;
        private System.Windows.Forms.Label _lblSender;
        private System.Windows.Forms.Label _lblServer;
        private System.Windows.Forms.Label _lblSpeed;
        private System.Windows.Forms.Label _lblStyle;
        private System.Windows.Forms.Label _lblSubject;
        private System.Windows.Forms.Label _lblZielsystem;
        private System.Windows.Forms.Label _lblmaxTriesSMS;
        private System.Windows.Forms.NumericUpDown _nudIdleTime;
        private System.Windows.Forms.NumericUpDown _nudMaxTriesEMAIL;
        private System.Windows.Forms.NumericUpDown _nudMaxTriesSMS;
        private System.Windows.Forms.RadioButton _rdbCALROZODotNetCompactPlus;
        private System.Windows.Forms.RadioButton _rdbCALROZODotNetLight;
        private System.Windows.Forms.RadioButton _rdbCALROZODotNetPro;
        private System.Windows.Forms.RadioButton _rdbCALROZODotNetServer;
        private System.Windows.Forms.RadioButton _rdbCALROZODotNet_EMBEDDED_C;
        private System.Windows.Forms.RadioButton _rdbLOGASCII;
        private System.Windows.Forms.RadioButton _rdbLOGDBConnection;
        private System.Windows.Forms.RadioButton _rdbLOGMGD;
        private System.Windows.Forms.TabPage _tabLORBEVEX;
        private System.Windows.Forms.TabPage _tabProjectInfo;
        private System.Windows.Forms.TextBox _txtCALROZOProperties;
        private System.Windows.Forms.TextBox _txtDialSeq;
        private System.Windows.Forms.TextBox _txtGSM_MODEM_Address;
        private System.Windows.Forms.TextBox _txtGSM_MODEM_Credit_Balance;
        private System.Windows.Forms.TextBox _txtGSM_MODEM_Dial;
        private System.Windows.Forms.TextBox _txtGSM_MODEM_HangUp;
        private System.Windows.Forms.TextBox _txtGSM_MODEM_Init1;
        private System.Windows.Forms.TextBox _txtGSM_MODEM_Init2;
        private System.Windows.Forms.TextBox _txtGSM_MODEM_Port;
        private System.Windows.Forms.TextBox _txtGSM_MODEM_confirmation;
        private System.Windows.Forms.TextBox _txtGSM_MODEM_field_intensity;
        private System.Windows.Forms.TextBox _txtHangUp;
        private System.Windows.Forms.TextBox _txtModem;
        private System.Windows.Forms.TextBox _txtNebenstelle;
        private System.Windows.Forms.TextBox _txtPOPPass;
        private System.Windows.Forms.TextBox _txtPOPServer;
        private System.Windows.Forms.TextBox _txtPOPUser;
        private System.Windows.Forms.TextBox _txtResolutionX;
        private System.Windows.Forms.TextBox _txtResolutionY;
        private System.Windows.Forms.TextBox _txtSMTPServer;
        private System.Windows.Forms.TextBox _txtSender;
        private System.Windows.Forms.TextBox _txtServer;
        private System.Windows.Forms.TextBox _txtSubject;

        internal virtual System.Windows.Forms.GroupBox GroupBox2
        {
            get { return _GroupBox2; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _GroupBox2 = value; }
        }

        internal virtual System.Windows.Forms.Label Label27
        {
            get { return _Label27; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _Label27 = value; }
        }

        internal virtual System.Windows.Forms.TextBox txtGSM_MODEM_Address
        {
            get { return _txtGSM_MODEM_Address; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _txtGSM_MODEM_Address = value; }
        }

        internal virtual System.Windows.Forms.TextBox txtGSM_MODEM_Port
        {
            get { return _txtGSM_MODEM_Port; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _txtGSM_MODEM_Port = value; }
        }

        internal virtual System.Windows.Forms.TextBox txtGSM_MODEM_HangUp
        {
            get { return _txtGSM_MODEM_HangUp; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _txtGSM_MODEM_HangUp = value; }
        }

        internal virtual System.Windows.Forms.Label Label32
        {
            get { return _Label32; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _Label32 = value; }
        }

        internal virtual System.Windows.Forms.TextBox txtGSM_MODEM_Dial
        {
            get { return _txtGSM_MODEM_Dial; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _txtGSM_MODEM_Dial = value; }
        }

        internal virtual System.Windows.Forms.Label Label31
        {
            get { return _Label31; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _Label31 = value; }
        }

        internal virtual System.Windows.Forms.TextBox txtGSM_MODEM_Init2
        {
            get { return _txtGSM_MODEM_Init2; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _txtGSM_MODEM_Init2 = value; }
        }

        internal virtual System.Windows.Forms.Label Label30
        {
            get { return _Label30; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _Label30 = value; }
        }

        internal virtual System.Windows.Forms.TextBox txtGSM_MODEM_Init1
        {
            get { return _txtGSM_MODEM_Init1; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _txtGSM_MODEM_Init1 = value; }
        }

        internal virtual System.Windows.Forms.Label Label29
        {
            get { return _Label29; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _Label29 = value; }
        }

        internal virtual System.Windows.Forms.Button Btn_GSM_Liste
        {
            get { return _Btn_GSM_Liste; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = Button2_Click_2;
                if (_Btn_GSM_Liste != null)
                {
                    _Btn_GSM_Liste.Click -= handler;
                }
                _Btn_GSM_Liste = value;
                if (_Btn_GSM_Liste != null)
                {
                    _Btn_GSM_Liste.Click += handler;
                }
            }
        }

        internal virtual System.Windows.Forms.CheckBox frmOption_chk_GSM_Receive
        {
            get { return _frmOption_chk_GSM_Receive; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = frmOption_chk_GSM_Receive_CheckedChanged;
                if (_frmOption_chk_GSM_Receive != null)
                {
                    _frmOption_chk_GSM_Receive.CheckedChanged -= handler;
                }
                _frmOption_chk_GSM_Receive = value;
                if (_frmOption_chk_GSM_Receive != null)
                {
                    _frmOption_chk_GSM_Receive.CheckedChanged += handler;
                }
            }
        }

        internal virtual System.Windows.Forms.TextBox txtGSM_MODEM_field_intensity
        {
            get { return _txtGSM_MODEM_field_intensity; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _txtGSM_MODEM_field_intensity = value; }
        }

        internal virtual System.Windows.Forms.Label Label34
        {
            get { return _Label34; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _Label34 = value; }
        }

        internal virtual System.Windows.Forms.TextBox txtGSM_MODEM_Credit_Balance
        {
            get { return _txtGSM_MODEM_Credit_Balance; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _txtGSM_MODEM_Credit_Balance = value; }
        }

        internal virtual System.Windows.Forms.Label Label33
        {
            get { return _Label33; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _Label33 = value; }
        }

        internal virtual System.Windows.Forms.TextBox txtGSM_MODEM_confirmation
        {
            get { return _txtGSM_MODEM_confirmation; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _txtGSM_MODEM_confirmation = value; }
        }

        internal virtual System.Windows.Forms.Label Label36
        {
            get { return _Label36; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _Label36 = value; }
        }

        internal virtual System.Windows.Forms.CheckBox frmOption_chk_GSM_Check4Balance
        {
            get { return _frmOption_chk_GSM_Check4Balance; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _frmOption_chk_GSM_Check4Balance = value; }
        }

        internal virtual System.Windows.Forms.Label Label37
        {
            get { return _Label37; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _Label37 = value; }
        }

        internal virtual System.Windows.Forms.CheckBox chkIdleBlocker
        {
            get { return _chkIdleBlocker; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _chkIdleBlocker = value; }
        }

        internal virtual System.Windows.Forms.CheckBox chkUseSSL
        {
            get { return _chkUseSSL; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _chkUseSSL = value; }
        }

        internal virtual System.Windows.Forms.Button Button2
        {
            get { return _Button2; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = Button2_Click_4;
                if (_Button2 != null)
                {
                    _Button2.Click -= handler;
                }
                _Button2 = value;
                if (_Button2 != null)
                {
                    _Button2.Click += handler;
                }
            }
        }

        internal virtual System.Windows.Forms.CheckBox chkMenueInActive
        {
            get { return _chkMenueInActive; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _chkMenueInActive = value; }
        }

        internal virtual System.Windows.Forms.CheckBox chkInfoTextePlusGlobalNamen
        {
            get { return _chkInfoTextePlusGlobalNamen; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = chkInfoTextePlusGlobalNamen_CheckedChanged;
                if (_chkInfoTextePlusGlobalNamen != null)
                {
                    _chkInfoTextePlusGlobalNamen.CheckedChanged -= handler;
                }
                _chkInfoTextePlusGlobalNamen = value;
                if (_chkInfoTextePlusGlobalNamen != null)
                {
                    _chkInfoTextePlusGlobalNamen.CheckedChanged += handler;
                }
            }
        }

        internal virtual System.Windows.Forms.RadioButton rdbCALROZODotNet_EMBEDDED_C
        {
            get { return _rdbCALROZODotNet_EMBEDDED_C; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _rdbCALROZODotNet_EMBEDDED_C = value; }
        }

        internal virtual System.Windows.Forms.Panel Panel1
        {
            get { return _Panel1; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _Panel1 = value; }
        }

        internal virtual System.Windows.Forms.Panel Panel2
        {
            get { return _Panel2; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _Panel2 = value; }
        }

        private void frmProjektEigenschaften_FormClosing(object sender, FormClosingEventArgs e)
        {
            GlobalFile.SaveFormState(this, "");
            // Call the SaveFormState() method of the GlobalFile object.
        }

        private void frmProjektEigenschaften_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            int nHelpTopicID;

            // Set the initial value of nHelpTopicID to a default value of 1300.
            nHelpTopicID = 1300;

            switch (TabControl1.SelectedIndex)
            {
                case 0:
                    {
                        // If the selected index is 0 (which represents the first tab in the TabControl), assign the value 1310 to nHelpTopicID.
                        nHelpTopicID = 1310;
                        break;
                    }

                case 1:
                    {
                        // If the selected index is 1 (which represents the second tab in the TabControl), assign the value 1320 to nHelpTopicID.
                        nHelpTopicID = 1320;
                        break;
                    }

                case 2:
                    {
                        // If the selected index is 2 (which represents the third tab in the TabControl), assign the value 1330 to nHelpTopicID.
                        nHelpTopicID = 1330;
                        break;
                    }

                case 3:
                    {
                        // If the selected index is 3 (which represents the fourth tab in the TabControl), assign the value 1340 to nHelpTopicID.
                        nHelpTopicID = 1340;
                        break;
                    }

                case 4:
                    {
                        // If the selected index is 4 (which represents the fifth tab in the TabControl), assign the value 1350 to nHelpTopicID.
                        nHelpTopicID = 1350;
                        break;
                    }

                case 5:
                    {
                        // If the selected index is 5 (which represents the sixth tab in the TabControl), assign the value 1360 to nHelpTopicID.
                        nHelpTopicID = 1360;
                        break;
                    }
                case 6:
                    {
                        // If the selected index is 6 (which represents the seventh tab in the TabControl), assign the value 1365 to nHelpTopicID.
                        nHelpTopicID = 1365;
                        break;
                    }

                case 7:
                    {
                        // If the selected index is 7 (which represents the eighth tab in the TabControl), assign the value 1370 to nHelpTopicID.
                        nHelpTopicID = 1370;
                        break;
                    }

                case 8:
                    {
                        // If the selected index is 8 (which represents the ninth tab in the TabControl), assign the value 1380 to nHelpTopicID.
                        nHelpTopicID = 1380;
                        break;
                    }
            }

            GlobalFile.CallHelp(this, nHelpTopicID);
            // Call the CallHelp method of the GlobalFile object, passing the current form instance and the calculated nHelpTopicID.
        }

        private void frmProjektEigenschaften_KeyUp(object sender, KeyEventArgs e)
        {
            // This method is triggered when a key is released on the form.

            // Check if the pressed key is the Escape key.
            if (e.KeyCode == Keys.Escape)
            {
                // Close the form.
                this.Close();
            }
        }

        private void frmProjektEigenschaften_Load(object sender, EventArgs e)
        {
            // Set the form's text to the translated text using the language resource
            Text = GlobalFile.Language.GetString(Text);

            // Translate the text of all controls on the form
            foreach (Control oControl1 in Controls)
            {
                oControl1.Text = GlobalFile.Language.GetString(oControl1.Text);

                foreach (Control oControl2 in oControl1.Controls)
                {
                    oControl2.Text = GlobalFile.Language.GetString(oControl2.Text);

                    foreach (Control oControl3 in oControl2.Controls)
                    {
                        oControl3.Text = GlobalFile.Language.GetString(oControl3.Text);

                        foreach (Control oControl4 in oControl3.Controls)
                        {
                            oControl4.Text = GlobalFile.Language.GetString(oControl4.Text);

                            foreach (Control oControl5 in oControl4.Controls)
                            {
                                oControl5.Text = GlobalFile.Language.GetString(oControl5.Text);
                            }
                        }
                    }
                }
            }

            foreach (DataGridViewColumn oColumn in dgvFonts.Columns)
            {
                oColumn.HeaderCell.Value = GlobalFile.Language.GetString(Conversions.ToString(oColumn.HeaderCell.Value));
            }

            lblTagMonat.Click += PV_Click;
            lblStundeMinute.Click += PV_Click;
            lblBildToVDF.Click += PV_Click;
            lblRemoteBild.Click += PV_Click;
            lblFeldNrVDF.Click += PV_Click;
            lblSysTimerVDF.Click += PV_Click;
            lblVDFRefresh.Click += PV_Click;
            lblSysEvents.Click += PV_Click;
            lblLayer.Click += PV_Click;

            lblTagMonat.TextChanged += PVLabelTextChanged;
            lblStundeMinute.TextChanged += PVLabelTextChanged;
            lblBildToVDF.TextChanged += PVLabelTextChanged;
            lblRemoteBild.TextChanged += PVLabelTextChanged;
            lblFeldNrVDF.TextChanged += PVLabelTextChanged;
            lblSysTimerVDF.TextChanged += PVLabelTextChanged;
            lblVDFRefresh.TextChanged += PVLabelTextChanged;
            lblSysEvents.TextChanged += PVLabelTextChanged;
            lblLayer.TextChanged += PVLabelTextChanged;

            chkTagMonat.Click += checkPV;
            chkStundeMinute.Click += checkPV;
            chkBildToVDF.Click += checkPV;
            chkRemoteBild.Click += checkPV;
            chkFeldNrVDF.Click += checkPV;
            chkSysTimerVDF.Click += checkPV;
            chkVDFRefresh.Click += checkPV;
            chkSysEvents.Click += checkPV;
            chkLayer.Click += checkPV;

            nudSprachen.Minimum = (decimal)3d; // Set the minimum value of the nudSprachen control to 3.
            nudSprachen.Maximum = (decimal)GlobalFile.MaxSprache; // Set the maximum value of the nudSprachen control to GlobalFile.MaxSprache.

            getPictureList(); // Call the getPictureList() method to populate the picture list.
            loadVTP(); // Call the loadVTP() method to load the VTP settings.
            GetDBConnection(); // Call the GetDBConnection() method to retrieve the database connection information.

            loadSettings(); // Call the loadSettings() method to load the program's settings.
            SetCALROZOSettings(); // Call the SetCALROZOSettings() method to set the CALROZO settings.

            loadStyles(GlobalFile.StyleDirectory); // Call the loadStyles() method to load the styles from the specified directory.

            GlobalFile.LoadFormState(this, ""); // Call the LoadFormState() method of the GlobalFile object to load the form state.

            txtCALROZOProperties.TextChanged += CALROZOSettingsChanged; // Attach the CALROZOSettingsChanged() method as an event handler for the txtCALROZOProperties control's TextChanged event.
            cmbZielsysteme.SelectedIndexChanged += TargetDeviceChanged; // Attach the TargetDeviceChanged() method as an event handler for the cmbZielsysteme control's SelectedIndexChanged event.
            txtResolutionX.TextChanged += ResolutionChanged; // Attach the ResolutionChanged() method as an event handler for the txtResolutionX control's TextChanged event.
            txtResolutionY.TextChanged += ResolutionChanged; // Attach the ResolutionChanged() method as an event handler for the txtResolutionY control's TextChanged event.

            rdbCALROZODotNetPro.Click += CALROZOVersionChanged; // Attach the CALROZOVersionChanged() method as an event handler for the rdbCALROZODotNetPro control's Click event.
            rdbCALROZODotNetCompactPlus.Click += CALROZOVersionChanged; // Attach the CALROZOVersionChanged() method as an event handler for the rdbCALROZODotNetCompactPlus control's Click event.
            rdbCALROZODotNetServer.Click += CALROZOVersionChanged; // Attach the CALROZOVersionChanged() method as an event handler for the rdbCALROZODotNetServer control's Click event.
            rdbCALROZODotNetLight.Click += CALROZOVersionChanged; // Attach the CALROZOVersionChanged() method as an event handler for the rdbCALROZODotNetLight control's Click event.

            var tp = new ToolTip();
            tp.AutoPopDelay = 8000;
            tp.InitialDelay = 100;
            tp.ReshowDelay = 500;
            tp.ShowAlways = true;
            tp.SetToolTip(btnSpracheFontKopieren, GlobalFile.Language.GetString(Conversions.ToString(btnSpracheFontKopieren.Tag)));

            // Set the position of txtGSM_MODEM_Credit_Balance
            txtGSM_MODEM_Credit_Balance.Left = checked(frmOption_chk_GSM_Check4Balance.Left + frmOption_chk_GSM_Check4Balance.Width + 2);
            txtGSM_MODEM_Credit_Balance.Top = frmOption_chk_GSM_Check4Balance.Top;
            txtGSM_MODEM_Port.Left = checked(Label37.Left + Label37.Width + 2);
        }

        private void Button2_Click(object sender, EventArgs e)
        {
            // This method is the event handler for the Button2 control's Click event.

            this.Close(); // Close the form when the Button2 control is clicked.
        }

        private void Button1_Click(object sender, EventArgs e)
        {
            // This method is the event handler for the Button1 control's Click event.

            this.saveSettings(); // Call the saveSettings() method to save the user's settings.
            GlobalFile.SetChangeFlag(true); // Set the GlobalFile's change flag to true to indicate that the settings have been changed.
            GlobalFile.SetMainTitle(); // Call the SetMainTitle() method of the GlobalFile object to update the main title bar.

            this.Close(); // Close the form.
        }

        /// <summary>
        /// Populates the cmbStartBild and cmbIdlePicture ComboBoxes with a list of pictures.
        /// </summary>
        private void getPictureList()
        {
            cmbStartBild.Items.Clear(); // Clear the cmbStartBild ComboBox items.
            cmbIdlePicture.Items.Clear(); // Clear the cmbIdlePicture ComboBox items.

            int i = 0; // Initialize the loop counter.

            do
            {
                // Check if the project name is not null and the background picture for the current index is not null.
                if ((object)GlobalFile.glbProject.Projectname != null && (object)GlobalFile.glbProject.BildBackgroundPicture[i] != null)
                {
                    // Format the value of i.
                    string value = Conversions.ToString(Strings.Format(checked(i + 1), "0000"));

                    // Check if the length of the picture name at the current index is greater than 0.
                    if (GlobalFile.glbProject.BildNamen[i].Length > 0)
                    {
                        // Format the value of i and append the picture name.
                        value = Conversions.ToString(Strings.Format(checked(i + 1), "0000")) + " " + GlobalFile.glbProject.BildNamen[i];
                    }

                    // Add the value to the cmbStartBild and cmbIdlePicture ComboBoxes.
                    cmbStartBild.Items.Add(value);
                    cmbIdlePicture.Items.Add(value);
                }

                i = checked(i + 1); // Increment the loop counter.
            } while (i <= 255); // Continue looping while the loop counter is at most 255.
        }
    }
}
