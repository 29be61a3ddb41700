using System;
using System.Diagnostics;
using System.IO;
using System.Text;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public partial class frmSendToDevice : System.Windows.Forms.Form
    {
        internal virtual System.Windows.Forms.TabControl tabMethod
        {
            get { return _tabMethod; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler handler = tabMethod_SelectedIndexChanged;
                if (_tabMethod != null)
                {
                    _tabMethod.SelectedIndexChanged -= handler;
                }

                _tabMethod = value;
                if (_tabMethod != null)
                {
                    _tabMethod.SelectedIndexChanged += handler;
                }
            }
        }
        internal virtual System.Windows.Forms.TabPage tabOtherDevice
        {
            get { return _tabOtherDevice; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _tabOtherDevice = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox grpChooseDir
        {
            get { return _grpChooseDir; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpChooseDir = value;
            }
        }
        internal virtual System.Windows.Forms.Button btnChooseDir
        {
            get { return _btnChooseDir; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler handler = btnChooseDir_Click;
                if (_btnChooseDir != null)
                {
                    _btnChooseDir.Click -= handler;
                }

                _btnChooseDir = value;
                if (_btnChooseDir != null)
                {
                    _btnChooseDir.Click += handler;
                }
            }
        }
        internal virtual System.Windows.Forms.TextBox txtOtherFolder
        {
            get { return _txtOtherFolder; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _txtOtherFolder = value;
            }
        }

        internal virtual System.Windows.Forms.TabPage tabFTP
        {
            get { return _tabFTP; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _tabFTP = value;
            }
        }
        internal virtual System.Windows.Forms.GroupBox GroupBox3
        {
            get { return _GroupBox3; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _GroupBox3 = value;
            }
        }
        internal virtual System.Windows.Forms.TextBox TextBox_FTP_PASS
        {
            get { return _TextBox_FTP_PASS; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _TextBox_FTP_PASS = value;
            }
        }
        internal virtual System.Windows.Forms.GroupBox GroupBox2
        {
            get { return _GroupBox2; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _GroupBox2 = value;
            }
        }
        internal virtual System.Windows.Forms.GroupBox GroupBox1
        {
            get { return _GroupBox1; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _GroupBox1 = value;
            }
        }
        internal virtual System.Windows.Forms.CheckBox ChkOldProjects
        {
            get { return _ChkOldProjects; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _ChkOldProjects = value;
            }
        }
        internal virtual System.Windows.Forms.GroupBox GroupBox4
        {
            get { return _GroupBox4; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _GroupBox4 = value;
            }
        }
        internal virtual System.Windows.Forms.CheckBox ChkOverwrite
        {
            get { return _ChkOverwrite; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _ChkOverwrite = value;
            }
        }
        internal virtual System.Windows.Forms.CheckBox chkStartCALROZO
        {
            get { return _chkStartCALROZO; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _chkStartCALROZO = value;
            }
        }
        internal virtual System.Windows.Forms.Button Button3
        {
            get { return _Button3; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler handler = Button3_Click;
                if (_Button3 != null)
                {
                    _Button3.Click -= handler;
                }

                _Button3 = value;
                if (_Button3 != null)
                {
                    _Button3.Click += handler;
                }
            }
        }

        internal virtual System.Windows.Forms.ComboBox cmbFTP_Server
        {
            get { return _cmbFTP_Server; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler handler1 = cmbFTP_Server_LostFocus;
                System.Windows.Forms.KeyEventHandler handler2 = cmbFTP_Server_KeyUp;
                System.Windows.Forms.KeyPressEventHandler handler3 = cmbFTP_Server_KeyPress;
                if (_cmbFTP_Server != null)
                {
                    _cmbFTP_Server.LostFocus -= handler1;
                    _cmbFTP_Server.KeyUp -= handler2;
                    _cmbFTP_Server.KeyPress -= handler3;
                }

                _cmbFTP_Server = value;
                if (_cmbFTP_Server != null)
                {
                    _cmbFTP_Server.LostFocus += handler1;
                    _cmbFTP_Server.KeyUp += handler2;
                    _cmbFTP_Server.KeyPress += handler3;
                }
            }
        }
        internal virtual System.Windows.Forms.ComboBox cmbFTP_Port
        {
            get { return _cmbFTP_Port; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler handler1 = cmbPort_LostFocus;
                System.Windows.Forms.KeyEventHandler handler2 = cmbPort_KeyUp;
                System.Windows.Forms.KeyPressEventHandler handler3 = cmbPort_KeyPress;
                if (_cmbFTP_Port != null)
                {
                    _cmbFTP_Port.LostFocus -= handler1;
                    _cmbFTP_Port.KeyUp -= handler2;
                    _cmbFTP_Port.KeyPress -= handler3;
                }

                _cmbFTP_Port = value;
                if (_cmbFTP_Port != null)
                {
                    _cmbFTP_Port.LostFocus += handler1;
                    _cmbFTP_Port.KeyUp += handler2;
                    _cmbFTP_Port.KeyPress += handler3;
                }
            }
        }
        internal virtual System.Windows.Forms.ComboBox cmbFTP_User
        {
            get { return _cmbFTP_User; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler handler1 = cmbUser_LostFocus;
                System.Windows.Forms.KeyEventHandler handler2 = cmbUser_KeyUp;
                System.Windows.Forms.KeyPressEventHandler handler3 = cmbUser_KeyPress;
                if (_cmbFTP_User != null)
                {
                    _cmbFTP_User.LostFocus -= handler1;
                    _cmbFTP_User.KeyUp -= handler2;
                    _cmbFTP_User.KeyPress -= handler3;
                }

                _cmbFTP_User = value;
                if (_cmbFTP_User != null)
                {
                    _cmbFTP_User.LostFocus += handler1;
                    _cmbFTP_User.KeyUp += handler2;
                    _cmbFTP_User.KeyPress += handler3;
                }
            }
        }

        internal virtual System.Windows.Forms.Button btnKillCALROZO
        {
            get { return _btnKillCALROZO; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler handler = btnKillCALROZO_Click;
                if (_btnKillCALROZO != null)
                {
                    _btnKillCALROZO.Click -= handler;
                }

                _btnKillCALROZO = value;
                if (_btnKillCALROZO != null)
                {
                    _btnKillCALROZO.Click += handler;
                }
            }
        }

        internal virtual System.Windows.Forms.Button btnStartCALROZO
        {
            get { return _btnStartCALROZO; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler handler = frmSendToDevice_btnStartCALROZO_Click;
                if (_btnStartCALROZO != null)
                {
                    _btnStartCALROZO.Click -= handler;
                }

                _btnStartCALROZO = value;
                if (_btnStartCALROZO != null)
                {
                    _btnStartCALROZO.Click += handler;
                }
            }
        }

        internal virtual System.Windows.Forms.DataGridView dgvOutput
        {
            get { return _dgvOutput; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _dgvOutput = value;
            }
        }
        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn clmMsg
        {
            get { return _clmMsg; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _clmMsg = value;
            }
        }
        internal virtual System.Windows.Forms.DataGridViewImageColumn clmStatus
        {
            get { return _clmStatus; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _clmStatus = value;
            }
        }
        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn1
        {
            get { return _DataGridViewTextBoxColumn1; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn1 = value;
            }
        }
        internal virtual System.Windows.Forms.DataGridViewImageColumn DataGridViewImageColumn1
        {
            get { return _DataGridViewImageColumn1; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewImageColumn1 = value;
            }
        }
        internal virtual System.Windows.Forms.Button btnStop
        {
            get { return _btnStop; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler handler = btnStop_Click;
                if (_btnStop != null)
                {
                    _btnStop.Click -= handler;
                }

                _btnStop = value;
                if (_btnStop != null)
                {
                    _btnStop.Click += handler;
                }
            }
        }
        internal virtual System.Windows.Forms.Button btnClose
        {
            get { return _btnClose; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler handler = btnClose_Click;
                if (_btnClose != null)
                {
                    _btnClose.Click -= handler;
                }

                _btnClose = value;
                if (_btnClose != null)
                {
                    _btnClose.Click += handler;
                }
            }
        }
        internal virtual System.Windows.Forms.ComboBox cmbZielsysteme
        {
            get { return _cmbZielsysteme; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _cmbZielsysteme = value;
            }
        }

        internal virtual System.Windows.Forms.Label lblZielsystem
        {
            get { return _lblZielsystem; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _lblZielsystem = value;
            }
        }

        internal virtual System.Windows.Forms.CheckBox chkUserFiles
        {
            get { return _chkUserFiles; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _chkUserFiles = value;
            }
        }

        internal virtual System.Windows.Forms.Button btnCompareProject
        {
            get { return _btnCompareProject; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler handler = btnCompareProject_Click;
                if (_btnCompareProject != null)
                {
                    _btnCompareProject.Click -= handler;
                }

                _btnCompareProject = value;
                if (_btnCompareProject != null)
                {
                    _btnCompareProject.Click += handler;
                }
            }
        }

        private void frmSendToDevice_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
        {
            if (_PerformingTransaction)
            {
                _ = Microsoft.VisualBasic.Interaction.MsgBox(GlobalFile.Language.GetString("*frmSendToDevice_PerformingTransaction"), Microsoft.VisualBasic.MsgBoxStyle.Information, null);
                e.Cancel = true;
            }
            else
            {
                GlobalFile.SaveFormState(this, "");
                saveSettings();
            }
        }

        private void frmSendToDevice_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            if (e.KeyCode == System.Windows.Forms.Keys.Escape)
                Close();

            if (e.KeyCode == System.Windows.Forms.Keys.F1)
                GlobalFile.CallHelp(this, 1420);
        }

        private void frmSendToDevice_Load(object sender, System.EventArgs e)
        {
            Text = GlobalFile.Language.GetString(Text);

            Icon = System.Drawing.Icon.FromHandle(global::ValvoTra.My.Resources.Resources._16x16_Sync.GetHicon());
            foreach (System.Windows.Forms.Control ctl in Controls)
            {
                ctl.Text = GlobalFile.Language.GetString(ctl.Text);
                foreach (System.Windows.Forms.Control c in ctl.Controls)
                {
                    c.Text = GlobalFile.Language.GetString(c.Text);
                    foreach (System.Windows.Forms.Control c1 in c.Controls)
                        c1.Text = GlobalFile.Language.GetString(c1.Text);
                }
            }

            GlobalFile.LoadFormState(this, "");

            loadSettings();
            loadVTP();

            _runningWin7 = System.Environment.OSVersion.Version >= new System.Version(6, 1, 7600);

            cmbZielsysteme.SelectedIndexChanged += TargetDeviceChanged;
        }

        private void btnSend_Click(object sender, System.EventArgs e)
        {
            bool isDotNet = false;
            if (_vtpInfo.DotNetFrameWork != null && _vtpInfo.DotNetFrameWork != string.Empty && string.Compare(_vtpInfo.DotNetFrameWork.Trim(), "C1.1", true) == 0)
            {
                isDotNet = true;
            }
            if (isDotNet)
            {
                GlobalFile.SaveProject(ref GlobalFile.glbProject);
                GlobalFile.SaveProjectDotNet(GlobalFile.glbProject, true);
            }
            else
            {
                GlobalFile.CheckForUncompiledScripts();
                if (GlobalFile.ChangeFlag())
                {
                    var saveBox = new frmSaveDialog(GlobalFile.glbProject.Path, 0);
                    _ = saveBox.ShowDialog();
                    var result = saveBox.DialogResult;

                    saveBox.Dispose();
                    saveBox = null;
                    System.Windows.Forms.Application.DoEvents();

                    if (result == System.Windows.Forms.DialogResult.Yes)
                    {
                        GlobalFile.SaveProject(ref GlobalFile.glbProject);
                        GlobalFile.SaveProjectDotNet(GlobalFile.glbProject, false);
                    }
                    else if (result == System.Windows.Forms.DialogResult.Cancel)
                        return;
                }
            }

            LockButtons();
            btnStop.Enabled = true;
            _PerformingTransaction = true;

            if (tabMethod.SelectedTab.Name == "tabOtherDevice")
            {
                dgvOutput.Rows.Clear();
                _thr = new System.Threading.Thread(CopyFilesToSelectedFolder);
                _thr.Start();
                while (_thr.IsAlive)
                    System.Windows.Forms.Application.DoEvents();
            }
            else if (tabMethod.SelectedTab.Name == "tabFTP")
            {
                if (_filelist != null)
                {
                    _filelist.Clear();
                    _filelist = null;
                }

                GenerateCALROZOFileInfo();
                GenerateFileInfo();

                _ftpIP = GetFTPAddress();
                _ftpUser = cmbFTP_User.Text;
                _ftpPwd = TextBox_FTP_PASS.Text;
                if (!short.TryParse(cmbFTP_Port.Text, out _ftpPort))
                {
                    _ftpPort = 21;
                }

                dgvOutput.Rows.Clear();

                _thr = new System.Threading.Thread(UploadFilesToFTPServer);
                _thr.Start();
                while (_thr.IsAlive)
                    System.Windows.Forms.Application.DoEvents();
            }

            UnlockButtons();
            btnStop.Enabled = false;
            _PerformingTransaction = false;
            btnSend.Text = GlobalFile.Language.GetString("*frmSendToDevice_btnReSend");
        }

        // Process telnet commands
        private string sendTelnetCommand(TelnetCommand cmd)
        {
            string ret = string.Empty;
            string LfMessage = string.Empty;
            string path = string.Empty;
            string telnethost = _ftpIP;
            int telnetport = 23;
            TelnetConnection tc = null;
            try
            {
                tc = new TelnetConnection(telnethost, telnetport);
                LfMessage = tc.Read();
                if (LfMessage != null)
                {
                    LfMessage = LfMessage.TrimEnd();
                }

                int retryCount = default;
                bool doLogin = LfMessage.EndsWith("Login:", StringComparison.InvariantCultureIgnoreCase);
                // Login with user and Passwort
                while (true)
                {
                    if (doLogin)
                    {
                        LfMessage = tc.Login(_ftpUser, _ftpPwd, 250);
                    }

                    if (LfMessage != null)
                    {
                        LfMessage = LfMessage.TrimEnd();
                    }

                    if (LfMessage == null || LfMessage.Length < 1 || LfMessage.EndsWith("Login:", StringComparison.InvariantCultureIgnoreCase))
                    {
                        if (retryCount < 2)
                        {
                            retryCount += 1;
                            System.Threading.Thread.Sleep(1000);
                            doLogin = true;
                            continue;
                        }
                    }

                    break;
                }

                if (LfMessage != null && LfMessage.EndsWith(@"\>"))
                {
                    // search device root
                    tc.WriteLine("dir");
                    LfMessage = tc.Read();
                    if (LfMessage != null && LfMessage != string.Empty)
                    {
                        string[] posix;
                        posix = LfMessage.Split('\r');
                        if (posix != null)
                        {
                            int stop_ = posix.Length - 1;
                            for (int i = 0, loopTo = stop_; i <= loopTo; i++)
                            {
                                if (posix[i] != null && posix[i].ToString() != "")
                                {
                                    if (posix[i].IndexOf("NAND Flash", StringComparison.InvariantCultureIgnoreCase) >= 0)
                                    {
                                        path = @"\NAND Flash";
                                        break;
                                    }
                                    else if (posix[i].IndexOf("HardDisk", StringComparison.InvariantCultureIgnoreCase) >= 0)
                                    {
                                        path = @"\HardDisk";
                                        break;
                                    }
                                    else if (posix[i].IndexOf("Flashdisk", StringComparison.InvariantCultureIgnoreCase) >= 0)
                                    {
                                        path = @"\Flashdisk";
                                        break;
                                    }
                                }
                            }
                        }
                    }

                    if ((path ?? "") != (string.Empty ?? ""))
                    {
                        // with Main dir
                        switch (cmd)
                        {
                            case TelnetCommand.StartCALROZO:
                                {
                                    if (_vtpInfo.CALROZO == CALROZO_Version.CALROZO_DotNetCompactPlus)
                                    {
                                        tc.WriteLine("start \"" + path + @"\calrozo\vokplus.exe""");
                                    }
                                    else
                                    {
                                        tc.WriteLine("start \"" + path + @"\calrozo\calrozo.exe""");
                                    }

                                    LfMessage = tc.Read();
                                    break;
                                }
                            case TelnetCommand.KillCALROZO:
                                {
                                    tc.WriteLine("start \"" + path + @"\calrozo\KillCALROZO.exe""");
                                    LfMessage = tc.Read();
                                    break;
                                }
                        }
                    }
                }
                else
                {
                    switch (cmd)
                    {
                        case TelnetCommand.StartCALROZO:
                            ret = GlobalFile.Language.GetString("*sendToDeviceErrorStartingCALROZO");
                            break;
                        case TelnetCommand.KillCALROZO:
                            ret = GlobalFile.Language.GetString("*sendToDeviceErrorKillingCALROZO");
                            break;
                        default:
                            {
                                ret = "sendTelnetCommand()";
                                break;
                            }
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                switch (cmd)
                {
                    case TelnetCommand.StartCALROZO:
                        ret = GlobalFile.Language.GetString("*sendToDeviceErrorStartingCALROZO") + "\r\n" + ex.ToString();
                        break;
                    case TelnetCommand.KillCALROZO:
                        ret = GlobalFile.Language.GetString("*sendToDeviceErrorKillingCALROZO") + "\r\n" + ex.ToString();
                        break;
                    default:
                        {
                            ret = "sendTelnetCommand():\r\n" + ex.ToString();
                            break;
                        }
                }
            }
            finally
            {
                telnethost = null;
                LfMessage = null;
                path = null;
                if (tc != null)
                {
                    tc.Close();
                    tc = null;
                }
            }

            return ret;
        }

        private string SendRequest(byte[] request, System.Net.Sockets.NetworkStream stream, string promptSearch = "")
        {
            string answer = string.Empty;

            // Send the request to the server
            byte[] receiverBytes = new byte[256];
            if (request is object && stream is object)
            {
                stream.Write(request, 0, request.Length);

                if (promptSearch is object && !Operators.CompareString(promptSearch, string.Empty, false).Equals(0))
                {
                    int bytequant = stream.Read(receiverBytes, 0, receiverBytes.Length);
                    string promptCode = BitConverter.ToString(receiverBytes, 0, bytequant) + "\r\n";
                    var sb = new System.Text.StringBuilder(Encoding.ASCII.GetString(receiverBytes, 0, bytequant));
                    while (!(promptCode.Contains(promptSearch)))
                    {
                        receiverBytes = new byte[256];
                        bytequant = stream.Read(receiverBytes, 0, receiverBytes.Length);
                        if (bytequant == 0)
                            break;
                        promptCode = promptCode.TrimEnd('\r', '\n') + "-" + BitConverter.ToString(receiverBytes, 0, bytequant) + "\r\n";
                        sb.Append(Encoding.Default.GetString(receiverBytes, 0, bytequant));
                    }

                    answer = sb.ToString();
                    sb = null;
                }
                else
                {
                    int bytequant = stream.Read(receiverBytes, 0, receiverBytes.Length);

                    // Return the message
                    answer = Encoding.ASCII.GetString(receiverBytes, 0, bytequant) + "\r\n";
                }
            }

            receiverBytes = null;
            return answer;
        }

        private string StarteVOKHTTP()
        {
            if (_ftpIP.Length == 0)
            {
                return GlobalFile.Language.GetString("*sendToDeviceNoIP");
            }

            string ret = string.Empty;
            if (File.Exists(Path.Combine(GlobalFile.AppPath, "WinCE_RemoteHTTP.exe")) == true)
            {
                string URL = "http://" + _ftpIP + "/sysadmin/?Client=NoFrames&Application=SysTools&Retrieve=Content&Item=Processes";
                string postBody = "Client=NoFrames&Application=SysTools&Retrieve=Content&Item=Processes&Commands=NewProc%3A%22%5C" + GerätePfad + @"%5Cvok%5Cvok.exe%22&NewProcessString=%22%5Charddisk%5Cvok%5Cvok.exe%22&NewValSubmit=Execute";
                try
                {
                    string fileName = Path.Combine(GlobalFile.AppPath, "WinCE_RemoteHTTP.exe");
                    var proc = new Process();
                    proc.StartInfo.FileName = fileName;
                    proc.StartInfo.Arguments = URL + " " + postBody + " " + _ftpUser + " " + _ftpPwd;
                    proc.StartInfo.UseShellExecute = false;
                    proc.StartInfo.RedirectStandardOutput = true;
                    proc.StartInfo.RedirectStandardError = true;
                    proc.Start();
                    ret = proc.StandardError.ReadToEnd();
                    proc.WaitForExit();
                }
                catch (Exception ex)
                {
                    ret = GlobalFile.Language.GetString("*sendToDeviceErrorStartingCALROZO") + "\r\n" + ex.ToString();
                }
            }
            else
            {
                ret = GlobalFile.Language.GetString("*NoSuchFile") + " WinCE_RemoteHTTP.exe";
            }

            return ret;
        }

        private string KilleVOKHTTP()
        {
            if (_ftpIP.Length == 0)
            {
                return GlobalFile.Language.GetString("*sendToDeviceNoIP");
            }

            string ret = string.Empty;
            if (File.Exists(Path.Combine(GlobalFile.AppPath, "WinCE_RemoteHTTP.exe")) == true)
            {
                string URL = "http://" + _ftpIP + "/sysadmin/?Client=NoFrames&Application=SysTools&Retrieve=Content&Item=Processes";
                string postBody = "Client=NoFrames&Application=SysTools&Retrieve=Content&Item=Processes&Commands=NewProc%3A%22%5C" + GerätePfad + @"%5Cvok%5Ckillvok.exe%22&NewProcessString=%22%5Charddisk%5Cvok%5Ckillvok.exe%22&NewValSubmit=Execute";
                try
                {
                    string fileName = Path.Combine(GlobalFile.AppPath, "WinCE_RemoteHTTP.exe");
                    var proc = new Process();
                    proc.StartInfo.FileName = fileName;
                    proc.StartInfo.Arguments = URL + " " + postBody + " " + _ftpUser + " " + _ftpPwd;
                    proc.StartInfo.UseShellExecute = false;
                    proc.StartInfo.RedirectStandardOutput = true;
                    proc.StartInfo.RedirectStandardError = true;
                    proc.Start();
                    ret = proc.StandardError.ReadToEnd();
                    proc.WaitForExit();
                }

                catch (Exception ex)
                {
                    ret = GlobalFile.Language.GetString("*sendToDeviceErrorKillingCALROZO") + "\r\n" + ex.ToString();
                }
            }
            else
            {
                ret = GlobalFile.Language.GetString("*NoSuchFile") + " WinCE_RemoteHTTP.exe";
            }

            return ret;
        }

        // Extract the IP address of the ComboBox entry
        private string GetFTPAddress()
        {
            string[] tempAddress = null;
            if (cmbFTP_Server.Text is object && !Operators.CompareString(cmbFTP_Server.Text, string.Empty, false).Equals(0))
            {
                tempAddress = cmbFTP_Server.Text.Split(new[] { '-' }, 2);
            }

            if (tempAddress == null || tempAddress.Length < 1)
            {
                return string.Empty;
            }
            else
            {
                return tempAddress[0].Trim();
            }
        }

        public void OnThreadSetOutput()
        {
            System.EventHandler del = ThreadSetOutput;
            Invoke(del);
        }

        private void ThreadSetOutput(object sender, System.EventArgs e)
        {
            dgvOutput.Rows.Add();
            dgvOutput[0, dgvOutput.RowCount - 1].Value = _notification;
            dgvOutput[1, dgvOutput.RowCount - 1].Value = global::ValvoTra.My.Resources.Resources.button_links_24;
            dgvOutput.CurrentCell = dgvOutput[0, dgvOutput.RowCount - 1];
        }

        public void OnThreadSetStatus()
        {
            System.EventHandler del = ThreadSetStatus;
            Invoke(del);
        }
    }
}
