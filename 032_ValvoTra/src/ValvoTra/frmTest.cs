/*
 * Runs a test-launch dialog for the global project. The user picks an edition radio button, an
 * optional start delay and switch text, and the form either starts the chosen runtime or writes a
 * shortcut in the user's Startup folder that starts it. Load translates the starred designer
 * texts, fills the switch list and restores earlier choices from VSettings.xml in SysPath.
 * FormClosing writes those choices back. buildCALROZOPath and getWorkingDirectory are shared by
 * the start and autostart paths, and the switch list and text box are kept in step by
 * lstParam_ItemCheck and txtParameter_KeyUp. Project, paths and language all come from GlobalFile,
 * not from fields of this form.
 */
namespace ValvoTra
{
    using Microsoft.VisualBasic;
    using Microsoft.VisualBasic.CompilerServices;
    using Microsoft.Win32;
    using Shell32;
    using System;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.IO;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Windows.Forms;
    using System.Xml;

    public partial class frmTest : Form
    {
        /// <summary>
        /// The form's own Load, KeyUp and FormClosing handlers are attached here. Control handlers
        /// are attached by the designer property setters when InitializeComponent assigns each
        /// control.
        /// </summary>
        public frmTest()
        {
            this.FormClosing += new FormClosingEventHandler(this.frmTest_FormClosing);
            this.KeyUp += new KeyEventHandler(this.frmTest_KeyUp);
            this.Load += new EventHandler(this.frmTest_Load);
            this.InitializeComponent();
        }

        /// <summary>
        /// Asks for confirmation first. Answering No does nothing. Either branch reports success or
        /// failure with a message box.
        /// </summary>
        private void btnAutostart_Click(object sender, EventArgs e)
        {
            if (Interaction.MsgBox(GlobalFile.Language.GetString("*CreateAutostart"), MsgBoxStyle.YesNo | MsgBoxStyle.Question, null) == MsgBoxResult.Yes)
            {
                // For example, a Startup folder C:\S and project "Demo" give
                // C:\S\CALLARO_Demo.lnk. CreateShortcut truncates any file of that name before
                // filling it.
                string sLinkFile = this.GetAutostartPath() + @"\CALLARO_" + GlobalFile.glbProject.Projectname + ".lnk";
                string sTargetFile;
                string sArguments;
                if (this.chkStartVer.Checked)
                {
                    // With a delay, the shortcut targets StartVer.exe from the working directory.
                    // It receives -t: and the spinner value, then the quoted runtime path, then
                    // the project switches.
                    sTargetFile = Path.Combine(this.getWorkingDirectory(), "StartVer.exe");
                    sArguments = "-t:" + this.nudStartVer.Value.ToString() + " ";
                    sArguments = sArguments + "\"" + this.buildCALROZOPath() + "\" ";
                    // With a delay of 5, this gives: -t:5 "C:\App\VOKPRO.exe"  \path="D:\P"
                    // "Demo". The two spaces come from the trailing space of the previous step and
                    // the leading space here.
                    sArguments = sArguments + " \\path=\"" + GlobalFile.glbProject.Path + "\" \"" + GlobalFile.glbProject.Projectname + "\"";
                    if (this.txtParameter.Text.Length > 0)
                    {
                        sArguments = sArguments + " " + this.txtParameter.Text;
                    }
                    // The working directory is the project's grandparent folder, the same one
                    // btnStart_Click uses.
                    if (this.CreateShortcut(sLinkFile, sTargetFile, sArguments, "", this.getWorkingDirectory()))
                    {
                        Interaction.MsgBox(GlobalFile.Language.GetString("*AutostartCreated"), MsgBoxStyle.Information, null);
                    }
                    else
                    {
                        Interaction.MsgBox(GlobalFile.Language.GetString("*AutostartNotCreated"), MsgBoxStyle.Information, null);
                    }
                }
                else
                {
                    // Without a delay, the runtime executable chosen by the radio buttons is the
                    // shortcut target itself.
                    sTargetFile = this.buildCALROZOPath();
                    sArguments = " \\path=\"" + GlobalFile.glbProject.Path + "\" \"" + GlobalFile.glbProject.Projectname + "\"";
                    if (this.rdbCALLAROOffline.Checked)
                    {
                        // \Offline is joined straight after the closing quote of the project name,
                        // with no space, and it comes before any user switches.
                        sArguments = sArguments + "\\Offline";
                    }
                    if (this.txtParameter.Text.Length > 0)
                    {
                        sArguments = sArguments + " " + this.txtParameter.Text;
                    }
                    if (this.CreateShortcut(sLinkFile, sTargetFile, sArguments, "", this.getWorkingDirectory()))
                    {
                        Interaction.MsgBox(GlobalFile.Language.GetString("*AutostartCreated"), MsgBoxStyle.Information, null);
                    }
                    else
                    {
                        Interaction.MsgBox(GlobalFile.Language.GetString("*AutostartNotCreated"), MsgBoxStyle.Information, null);
                    }
                }
            }
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// Offers to save unsaved changes, copies the project's ini files next to the application,
        /// then starts the runtime with the same arguments that btnAutostart_Click builds. On
        /// success the form closes.
        /// </summary>
        private void btnStart_Click(object sender, EventArgs e)
        {
            // Checks for uncompiled scripts before the change flag is read.
            GlobalFile.CheckForUncompiledScripts();
            if (GlobalFile.ChangeFlag())
            {
                frmSaveDialog saveDialog = new frmSaveDialog(GlobalFile.glbProject.Path, 0);
                saveDialog.ShowDialog();
                // The cast works because DialogResult and MsgBoxResult share the values for Yes
                // (6) and Cancel (2). Any other answer, such as No, continues without saving.
                MsgBoxResult answer = (MsgBoxResult)saveDialog.DialogResult;
                saveDialog.Dispose();
                saveDialog = null;
                if (answer == MsgBoxResult.Yes)
                {
                    // Pending window messages are processed before the save starts.
                    Application.DoEvents();
                    // The project is written in both formats before the runtime reads it.
                    GlobalFile.SaveProject(ref GlobalFile.glbProject);
                    GlobalFile.SaveProjectDotNet(GlobalFile.glbProject, false);
                }
                else if (answer == MsgBoxResult.Cancel)
                {
                    return;
                }
            }
            try
            {
                // The offline CompactPlus edition is refused when PROCESSOR_ARCHITECTURE reports
                // 64 bit. The form then closes without starting anything.
                if (this.rdbCALLAROOffline.Checked && (GlobalFile.glbProject.CALROZOVersion == CALROZO_Version.CALROZO_DotNetCompactPlus) && this.Is64BitOS())
                {
                    Interaction.MsgBox(GlobalFile.Language.GetString("*DotNet64BitError"), MsgBoxStyle.Information, null);
                    this.Close();
                }
                else
                {
                    Process process = new Process();
                    // This is the working directory, not the executable. It also holds
                    // StartVer.exe.
                    string fileName = this.getWorkingDirectory();

                    // Copy .ini-File
                    if (File.Exists(Path.Combine(GlobalFile.glbProject.Path, "VisAMVOK.ini")))
                    {
                        // The project's VisAMVOK.ini replaces any copy in AppPath.
                        File.Copy(Path.Combine(GlobalFile.glbProject.Path, "VisAMVOK.ini"), Path.Combine(GlobalFile.AppPath, "VisAMVOK.ini"), true);
                    }
                    // Slots 0 to 7. Kanal[i, 0] is an index into ChannelNames. The slot is skipped
                    // when the index is 0 or out of range, or when the channel has no ini file
                    // name.
                    for (int i = 0; i <= 7; i++)
                    {
                        int iChannel = GlobalFile.glbProject.Kanal[i, 0];
                        if (iChannel > 0 && iChannel < GlobalFile.ChannelNames.Length && !ReferenceEquals(GlobalFile.ChannelNames[iChannel].IniFileName, null) && GlobalFile.ChannelNames[iChannel].IniFileName != string.Empty)
                        {
                            if (File.Exists(Path.Combine(GlobalFile.glbProject.Path, GlobalFile.ChannelNames[iChannel].IniFileName)))
                            {
                                File.Copy(Path.Combine(GlobalFile.glbProject.Path, GlobalFile.ChannelNames[iChannel].IniFileName), Path.Combine(GlobalFile.AppPath, GlobalFile.ChannelNames[iChannel].IniFileName), true);
                            }
                        }
                    }
                    // A second range starts at slot 19 and is used only when there are more than
                    // 18 channels. With 22 channels it visits slots 19, 20 and 21. Slots 8 to 18
                    // are not visited here.
                    if (GlobalFile.GetChannelCount() > 18)
                    {
                        int loopto1 = GlobalFile.GetChannelCount() - 1;
                        for (int i = 19; i <= loopto1; i++)
                        {
                            int iChannel = GlobalFile.glbProject.Kanal[i, 0];
                            if (iChannel > 0 && iChannel < GlobalFile.ChannelNames.Length && !ReferenceEquals(GlobalFile.ChannelNames[iChannel].IniFileName, null) && GlobalFile.ChannelNames[iChannel].IniFileName != string.Empty)
                            {
                                if (File.Exists(Path.Combine(GlobalFile.glbProject.Path, GlobalFile.ChannelNames[iChannel].IniFileName)))
                                {
                                    File.Copy(Path.Combine(GlobalFile.glbProject.Path, GlobalFile.ChannelNames[iChannel].IniFileName), Path.Combine(GlobalFile.AppPath, GlobalFile.ChannelNames[iChannel].IniFileName), true);
                                }
                            }
                        }
                    }

                    // When the executable is missing, the method returns with the form still open.
                    string filename = this.buildCALROZOPath();
                    if (!File.Exists(filename))
                    {
                        Interaction.MsgBox(GlobalFile.Language.GetString("*FileNotFound") + " " + Path.GetFileName(filename), MsgBoxStyle.Exclamation, null);
                        return;
                    }
                    // This holds the process's own StartInfo, so assignments made through it reach
                    // the process.
                    ProcessStartInfo startInfo = process.StartInfo;
                    string projectArguments = string.Empty;
                    // For example: \path="D:\P" "Demo".
                    projectArguments = "\\path=\"" + GlobalFile.glbProject.Path + "\" \"" + GlobalFile.glbProject.Projectname + "\"";
                    if (this.chkStartVer.Checked)
                    {
                        string fileName2 = Path.Combine(fileName, "StartVer.exe");
                        startInfo.FileName = fileName2;
                        // StartVer.exe receives the delay first, then the quoted runtime path,
                        // then the project switches.
                        startInfo.Arguments = "-t:" + this.nudStartVer.Value.ToString() + " ";
                        startInfo.Arguments = startInfo.Arguments + "\"" + filename + "\" ";
                        startInfo.Arguments = startInfo.Arguments + projectArguments;
                    }
                    else
                    {
                        startInfo.FileName = filename;
                        startInfo.Arguments = projectArguments;
                    }
                    // User switches follow the project arguments. \Offline is added last with no
                    // space, as in \path="D:\P" "Demo" \DS\V1\Offline.
                    if (this.txtParameter.Text.Length > 0)
                    {
                        startInfo.Arguments = startInfo.Arguments + " " + this.txtParameter.Text;
                    }
                    if (this.rdbCALLAROOffline.Checked)
                    {
                        startInfo.Arguments = startInfo.Arguments + @"\Offline";
                    }

                    startInfo.WorkingDirectory = fileName;
                    // The process is launched through the shell, and its output is not captured.
                    startInfo.UseShellExecute = true;
                    startInfo.RedirectStandardOutput = false;
                    // Only the local variable is cleared. process.StartInfo still holds every
                    // value set above.
                    startInfo = null;
                    process.Start();
                    // Closing raises FormClosing, which saves the current settings.
                    this.Close();
                }
            }
            catch (Exception ex)
            {
                // Any failure while copying or starting is logged and shown in full, and the form
                // closes.
                ProjectData.SetProjectError(ex);
                Exception exception = ex;
                GlobalFile.WriteToErrorLog(exception.ToString());
                Interaction.MsgBox(exception.ToString(), MsgBoxStyle.OkOnly, null);
                this.Close();
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Returns the grandparent of the project path. For D:\Work\Projects\Demo this is D:\Work.
        /// It returns the parent when there is no grandparent, and an empty string when there is no
        /// parent either, as with a root path.
        /// </summary>
        private string getWorkingDirectory()
        {
            DirectoryInfo parent = Directory.GetParent(GlobalFile.glbProject.Path);
            DirectoryInfo parentOfParent = null;
            if (parent != null)
            {
                parentOfParent = parent.Parent;
            }

            if (parentOfParent != null)
            {
                return parentOfParent.FullName;
            }
            if (parent != null)
            {
                return parent.FullName;
            }
            return string.Empty;
        }

        /// <summary>
        /// The spinner can only be edited while the delay box is checked. The designer starts it
        /// disabled, and the Checked assignment in loadSettings also passes through here.
        /// </summary>
        private void chkStartVer_CheckedChanged(object sender, EventArgs e)
        {
            this.nudStartVer.Enabled = this.chkStartVer.Checked;
        }

        /// <summary>
        /// Shell32 only hands out a link object for an item that already exists. So an empty file
        /// is created first, then found by name in its folder's namespace, then filled and saved.
        /// Arguments, description and working directory are set only when they are non-empty; the
        /// target is always set. On any exception the partial file is deleted and false is
        /// returned.
        /// </summary>
        private bool CreateShortcut(string sLinkFile, string sTargetFile, string sArguments = "", string sDescription = "", string sWorkingDir = "")
        {
            try
            {
                ShellClass shell = new ShellClass();
                // The path is split at the last backslash: C:\S\CALLARO_Demo.lnk gives folder C:\S
                // and name CALLARO_Demo.lnk.
                string path = sLinkFile.Substring(0, sLinkFile.LastIndexOf(@"\"));
                string fileName = sLinkFile.Substring(sLinkFile.LastIndexOf(@"\") + 1);
                int iFile = FileSystem.FreeFile();
                // Output mode creates the file or truncates an existing one to zero length. It is
                // closed at once so the shell can open it.
                FileSystem.FileOpen(iFile, sLinkFile, OpenMode.Output, OpenAccess.Default, OpenShare.Default, -1);
                FileSystem.FileClose(new int[] { iFile });
                Folder folder = shell.NameSpace(path);
                ShellLinkObject link = (ShellLinkObject)folder.Items().Item(fileName).GetLink;
                ShellLinkObject shellLink = link;
                if (sArguments.Length > 0)
                {
                    shellLink.Arguments = sArguments;
                }
                if (sDescription.Length > 0)
                {
                    shellLink.Description = sDescription;
                }
                if (sWorkingDir.Length > 0)
                {
                    shellLink.WorkingDirectory = sWorkingDir;
                }
                shellLink.Path = sTargetFile;
                // Missing.Value passes no target location, so the link is saved to its own file.
                link.Save(Missing.Value);
                shellLink = null;
                link = null;
                folder = null;
                shell = null;
                return true;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                if (File.Exists(sLinkFile))
                {
                    FileSystem.Kill(sLinkFile);
                }
                ProjectData.ClearProjectError();
                return false;
            }
        }

        /// <summary>
        /// Reads the Startup value under the per-user Shell Folders key. It returns an empty string
        /// when the value is empty, or when reading fails, for example because OpenSubKey returns
        /// null and GetValue then throws.
        /// </summary>
        private string GetAutostartPath()
        {
            try
            {
                object objectValue = RuntimeHelpers.GetObjectValue(Registry.CurrentUser.OpenSubKey(@"Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders", false).GetValue("Startup", ""));
                return ((objectValue == null || (objectValue.ToString().Length == 0)) ? "" : objectValue.ToString());
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
            return "";
        }

        /// <summary>
        /// When that runtime is absent, it returns an edition executable in AppPath. Pro and Light
        /// switch to their D variants when CALLARO_LOCK equals "HardLock" in any case. For example,
        /// Pro with CALLARO_LOCK=hardlock gives AppPath\VOKPROD.exe.
        /// </summary>
        private string buildCALROZOPath()
        {
            // Die Laufzeit, die der Build auslegt (out/CALROZO neben dem Editor im Repository), vor den Editionen im Programmordner
            string laufzeit = Path.GetFullPath(Path.Combine(GlobalFile.AppPath, "..", "..", "..", "..", "out", "CALROZO", "CALROZO.exe"));
            if (File.Exists(laufzeit))
            {
                return laufzeit;
            }
            string appPath = null;
            string lockType = null;
            appPath = GlobalFile.AppPath;
            // Adds a trailing backslash so plain concatenation forms a path: C:\App becomes
            // C:\App\VOKOFF.exe.
            if (!appPath.EndsWith(@"\"))
            {
                appPath = appPath + @"\";
            }
            try
            {
                // The machine-level variable wins. The user-level one is read only when the
                // machine level returns null. A failure is logged and leaves lockType null, which
                // selects the non-lock executables.
                lockType = Environment.GetEnvironmentVariable("CALLARO_LOCK", EnvironmentVariableTarget.Machine);
                if (lockType == null)
                {
                    lockType = Environment.GetEnvironmentVariable("CALLARO_LOCK", EnvironmentVariableTarget.User);
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception exception = ex;
                GlobalFile.WriteToErrorLog(exception.ToString());
                ProjectData.ClearProjectError();
            }
            // The radio buttons are tested in the order Offline, Pro, Server, Compact, Light. When
            // none is checked, VOKOFF.exe is returned.
            if (this.rdbCALLAROOffline.Checked)
            {
                if (GlobalFile.glbProject.CALROZOVersion == CALROZO_Version.CALROZO_DotNetCompactPlus)
                {
                    return (appPath + "VOKPLUS.exe");
                }
                return (appPath + "VOKOFF.exe");
            }
            if (this.rdbCALLAROPro.Checked)
            {
                if (!ReferenceEquals(lockType, null) && (string.Compare(lockType, "HardLock", true) == 0))
                {
                    return (appPath + "VOKPROD.exe");
                }
                return (appPath + "VOKPRO.exe");
            }
            if (this.rdbCALLAROServer.Checked)
            {
                return (appPath + "VOKSERVER.exe");
            }
            if (this.rdbCALLAROCompact.Checked)
            {
                return (appPath + "CALROZOEmbedded-C.exe");
            }
            if (this.rdbCALLAROLight.Checked)
            {
                if (!ReferenceEquals(lockType, null) && (string.Compare(lockType, "HardLock", true) == 0))
                {
                    return (appPath + "VOKLIGHTD.exe");
                }
                return (appPath + "VOKLIGHT.exe");
            }
            return (appPath + "VOKOFF.exe");
        }

        /// <summary>
        /// Runs on every close, whether from Cancel, Escape, a successful start or an error, so the
        /// current choices are always written back.
        /// </summary>
        private void frmTest_FormClosing(object sender, FormClosingEventArgs e)
        {
            GlobalFile.SaveFormState(this);
            this.saveSettings();

        }

        /// <summary>
        /// The designer sets KeyPreview, so keys released in any child control arrive here too.
        /// Return pressed in the switch box therefore also starts the runtime.
        /// </summary>
        private void frmTest_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                this.Close();
            }
            if (e.KeyCode == Keys.F1)
            {
                GlobalFile.CallHelp(this, 0x578);
            }
            if (e.KeyCode == Keys.Return)
            {
                // The handler does not use its sender or event arguments, so null is passed for
                // both.
                this.btnStart_Click(null, null);
            }
        }

        /// <summary>
        /// Texts are translated before the settings are restored, so the restored switch text is
        /// never passed through translation.
        /// </summary>
        private void frmTest_Load(object sender, EventArgs e)
        {
            GlobalFile.LoadFormState(this);

            // Only two levels are walked: the top-level controls and their direct children. That
            // reaches the radio buttons, the list, the check box and the spinner inside both group
            // boxes. Designer texts beginning with * act as language keys.
            foreach (Control control1 in this.Controls)
            {
                control1.Text = GlobalFile.Language.GetString(control1.Text);

                foreach (Control control2 in control1.Controls)
                {
                    control2.Text = GlobalFile.Language.GetString(control2.Text);
                }
            }
            this.Text = GlobalFile.Language.GetString("*frmTest") + ": " + GlobalFile.glbProject.Projectname;
            ToolTip tooltip = new ToolTip();
            // The tooltip lists the ten three-character switches in the same order as the list
            // items added below.
            tooltip.SetToolTip(this.txtParameter, @"\DS\DT\DD\DM\V1\VM\X2\XH\P1\P2");

            // The list must be filled before loadSettings, because loadSettings checks items by
            // matching them against the restored switch text.
            this.lstParam.Items.Clear();
            this.lstParam.Items.AddRange(new string[] { GlobalFile.Language.GetString("*debugDS"), GlobalFile.Language.GetString("*debugDT"), GlobalFile.Language.GetString("*debugDD"), GlobalFile.Language.GetString("*debugDM"), GlobalFile.Language.GetString("*debugV1"), GlobalFile.Language.GetString("*debugVM"), GlobalFile.Language.GetString("*debugX2"), GlobalFile.Language.GetString("*debugXH"), GlobalFile.Language.GetString("*debugP1"), GlobalFile.Language.GetString("*debugP2") });
            this.loadSettings();
            // The offline label names the edition that buildCALROZOPath will pick for this
            // project's version.
            if (GlobalFile.glbProject.CALROZOVersion == CALROZO_Version.CALROZO_DotNetCompactPlus)
            {
                this.rdbCALLAROOffline.Text = GlobalFile.Language.GetString("*CALROZO_Offline") + " (" + GlobalFile.Language.GetString("*CALROZO_DotNetCompactPlus") + ")";
            }
            else
            {
                this.rdbCALLAROOffline.Text = GlobalFile.Language.GetString("*CALROZO_Offline") + " (" + GlobalFile.Language.GetString("*CALROZO_DotNetPro") + ")";
            }
        }
        

        /// <summary>
        /// Each setting is applied only when its element exists, so missing elements leave the
        /// designer defaults in place. Errors are logged and reported without being rethrown.
        /// </summary>
        private void loadSettings()
        {
            try
            {
                string fileName = Path.Combine(GlobalFile.SysPath, "VSettings.xml");
                if (File.Exists(fileName))
                {
                    XmlDocument document = new XmlDocument();
                    document.Load(fileName);
                    XmlNode node = document["ValvoTra_Settings"];
                    if (node != null && node["TestSettings"] != null)
                    {
                        XmlNode testNode = node["TestSettings"];
                        XmlNode valueNode = testNode["CALROZO"];
                        if (valueNode != null)
                        {
                            string innerText = valueNode.InnerText;
                            // Comparisons are case-sensitive. Any unrecognised value selects
                            // Offline. A missing element leaves every radio button unchecked.
                            if (string.Compare(innerText, "CALLARO_Offline", false) == 0)
                            {
                                this.rdbCALLAROOffline.Checked = true;
                            }
                            else if (string.Compare(innerText, "CALLARO_Pro", false) == 0)
                            {
                                this.rdbCALLAROPro.Checked = true;
                            }
                            else if (string.Compare(innerText, "CALLARO_Server", false) == 0)
                            {
                                this.rdbCALLAROServer.Checked = true;
                            }
                            else if (string.Compare(innerText, "CALLARO_Embedded_C", false) == 0)
                            {
                                this.rdbCALLAROCompact.Checked = true;
                            }
                            else if (string.Compare(innerText, "CALLARO_Light", false) == 0)
                            {
                                this.rdbCALLAROLight.Checked = true;
                            }
                            else
                            {
                                this.rdbCALLAROOffline.Checked = true;
                            }
                        }
                        valueNode = testNode["Startverzögerung"];
                        if (valueNode != null)
                        {
                            // Stored as 255 or 0. Val reads the leading number, so any non-zero
                            // value checks the box, and text with no leading number counts as 0.
                            this.chkStartVer.Checked = Conversion.Val(valueNode.InnerText) != 0.0;
                        }
                        valueNode = testNode["StartverzögerungWert"];
                        if (valueNode != null)
                        {
                            // A value outside 1 to 60 makes the NumericUpDown throw
                            // ArgumentOutOfRangeException. The general catch below then shows the
                            // unknown-error message, and the Parameter element is not restored.
                            this.nudStartVer.Value = new decimal(Conversion.Val(valueNode.InnerText));
                        }
                        valueNode = testNode["Parameter"];
                        if (valueNode != null)
                        {
                            this.txtParameter.Text = valueNode.InnerText;
                            // An item is checked when the switch text contains the first three
                            // characters of that item's text.
                            int loopto = this.lstParam.Items.Count - 1;
                            for (int i = 0; i <= loopto; i++)
                            {
                                if (this.txtParameter.Text.Contains(this.lstParam.Items[i].ToString().Substring(0, 3)))
                                {
                                    // Each state change here raises ItemCheck. Because the
                                    // requested state already matches the text, the handler finds
                                    // nothing to add or remove.
                                    this.lstParam.SetItemChecked(i, true);
                                }
                                else
                                {
                                    this.lstParam.SetItemChecked(i, false);
                                }
                            }
                        }
                    }
                }
            }
            catch (UnauthorizedAccessException accessEx)
            {
                // Access errors get their own message; every other exception falls to the general
                // handler. Both are logged.
                ProjectData.SetProjectError(accessEx);
                UnauthorizedAccessException exception = accessEx;
                GlobalFile.WriteToErrorLog(exception.ToString());
                Interaction.MsgBox(GlobalFile.Language.GetString("*AccessErrorSettings"), MsgBoxStyle.Exclamation, null);
                ProjectData.ClearProjectError();
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception exception = ex;
                GlobalFile.WriteToErrorLog(exception.ToString());
                Interaction.MsgBox(GlobalFile.Language.GetString("*UnknownErrorSettings"), MsgBoxStyle.Exclamation, null);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Sets NewValue from CurrentValue, so every check event flips the item, and then edits the
        /// switch text to match. Unchecking \DS in \DS\V1 leaves \V1. The indeterminate state is
        /// not handled.
        /// </summary>
        private void lstParam_ItemCheck(object sender, ItemCheckEventArgs e)
        {
            if (e.CurrentValue == CheckState.Checked)
            {
                e.NewValue = CheckState.Unchecked;
                if (this.txtParameter.Text.Contains(this.lstParam.Items[e.Index].ToString().Substring(0, 3)))
                {
                    // Replace removes every occurrence of the three characters, not only the
                    // first.
                    this.txtParameter.Text = this.txtParameter.Text.Replace(this.lstParam.Items[e.Index].ToString().Substring(0, 3), string.Empty);
                }
            }
            else if (e.CurrentValue == CheckState.Unchecked)
            {
                e.NewValue = CheckState.Checked;
                if (!this.txtParameter.Text.Contains(this.lstParam.Items[e.Index].ToString().Substring(0, 3)))
                {
                    // The switch is appended with no separator, so \DS followed by \V1 gives
                    // \DS\V1.
                    this.txtParameter.Text = this.txtParameter.Text + this.lstParam.Items[e.Index].ToString().Substring(0, 3);
                }
            }
        }

        /// <summary>
        /// True when PROCESSOR_ARCHITECTURE contains "64", as AMD64 does. x86 or a missing variable
        /// gives false.
        /// </summary>
        private bool Is64BitOS()
        {
            bool flag = false;
            string val = null;
            try
            {
                val = Environment.GetEnvironmentVariable("PROCESSOR_ARCHITECTURE");
                if (!ReferenceEquals(val, null) && val.Contains("64"))
                {
                    flag = true;
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception exception = ex;
                // A failure is shown to the user and the result stays false.
                Interaction.MsgBox(exception.Message, MsgBoxStyle.OkCancel | MsgBoxStyle.Critical | MsgBoxStyle.Question, null);
                ProjectData.ClearProjectError();
            }
            finally
            {
                val = null;
            }

            return flag;
        }

        /// <summary>
        /// After every key release, each item is re-checked against the current text. A switch
        /// typed anywhere in the box checks its item, and deleting it unchecks the item.
        /// </summary>
        private void txtParameter_KeyUp(object sender, KeyEventArgs e)
        {
            {
                int loopto = this.lstParam.Items.Count - 1;
                for (int i = 0; i <= loopto; i++)
                {
                    if (this.txtParameter.Text.Contains(this.lstParam.Items[i].ToString().Substring(0, 3)))
                    {
                        this.lstParam.SetItemChecked(i, true);
                    }
                    else
                    {
                        this.lstParam.SetItemChecked(i, false);
                    }
                }
            }
        }

        /// <summary>
        /// Reuses an existing VSettings.xml so that other sections survive. Only TestSettings is
        /// rebuilt, from the current control states.
        /// </summary>
        private void saveSettings()
        {
            try
            {
                string settingsFile = Path.Combine(GlobalFile.SysPath, "VSettings.xml");
                XmlDocument document = new XmlDocument();
                XmlNode settingNode = null;
                XmlNode testNode = null;
                if (File.Exists(settingsFile))
                {
                    document.Load(settingsFile);
                    settingNode = document["ValvoTra_Settings"];
                    if (!ReferenceEquals(settingNode, null))
                    {
                        if (!ReferenceEquals(settingNode["TestSettings"], null))
                        {
                            testNode = settingNode["TestSettings"];
                        }
                        else
                        {
                            testNode = settingNode.AppendChild(document.CreateElement("TestSettings"));
                        }
                    }
                    else
                    {
                        settingNode = document.AppendChild(document.CreateElement("ValvoTra_Settings"));
                        testNode = settingNode.AppendChild(document.CreateElement("TestSettings"));
                    }
                }
                else
                {
                    XmlNode rootNode = document.AppendChild(document.CreateElement("ValvoTra_Settings"));
                    testNode = rootNode.AppendChild(document.CreateElement("TestSettings"));
                }
                if (!ReferenceEquals(testNode, null))
                {
                    // RemoveAll clears old children and attributes so repeated saves do not pile
                    // up duplicate elements.
                    testNode.RemoveAll();
                    settingNode = testNode.AppendChild(document.CreateElement("CALROZO"));
                    // These strings must match the ones loadSettings compares against. Any
                    // unmatched value, or no checked radio button, is stored as CALLARO_Offline.
                    if (true == this.rdbCALLAROOffline.Checked)
                    {
                        settingNode.InnerText = "CALLARO_Offline";
                    }
                    else if (true == this.rdbCALLAROPro.Checked)
                    {
                        settingNode.InnerText = "CALLARO_Pro";
                    }
                    else if (true == this.rdbCALLAROServer.Checked)
                    {
                        settingNode.InnerText = "CALLARO_Server";
                    }
                    else if (true == this.rdbCALLAROCompact.Checked)
                    {
                        settingNode.InnerText = "CALLARO_Embedded_C";
                    }
                    else if (true == this.rdbCALLAROLight.Checked)
                    {
                        settingNode.InnerText = "CALLARO_Light";
                    }
                    else
                    {
                        settingNode.InnerText = "CALLARO_Offline";
                    }
                    settingNode = testNode.AppendChild(document.CreateElement("Startverzögerung"));
                    // The checked state is stored as 255 or 0, which loadSettings reads back as
                    // non-zero or zero.
                    settingNode.InnerText = (this.chkStartVer.Checked ? byte.MaxValue : (byte)0).ToString();
                    settingNode = testNode.AppendChild(document.CreateElement("StartverzögerungWert"));
                    settingNode.InnerText = this.nudStartVer.Value.ToString();
                    settingNode = testNode.AppendChild(document.CreateElement("Parameter"));
                    settingNode.InnerText = this.txtParameter.Text;
                    
                }
                // The save overwrites the whole file.
                document.Save(settingsFile);
            }
            catch (UnauthorizedAccessException accessEx)
            {
                // Access errors get their own message; every other exception falls to the general
                // handler. Both are logged, and nothing is rethrown to the closing form.
                ProjectData.SetProjectError(accessEx);
                UnauthorizedAccessException exception = accessEx;
                GlobalFile.WriteToErrorLog(exception.ToString());
                Interaction.MsgBox(GlobalFile.Language.GetString("*AccessErrorSettings"), MsgBoxStyle.Exclamation, null);
                ProjectData.ClearProjectError();
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception exception = ex;
                GlobalFile.WriteToErrorLog(exception.ToString());
                Interaction.MsgBox(GlobalFile.Language.GetString("*UnknownErrorSettings"), MsgBoxStyle.Exclamation, null);
                ProjectData.ClearProjectError();
            }
        }
    }
}
