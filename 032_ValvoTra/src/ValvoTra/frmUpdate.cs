/*
 * Checks which program files are newer on an update server or inside a local .vup package, lets
 * the user tick them in a grid, downloads them into a temp folder, checks each against a checksum
 * and writes a batch file that moves the good ones into place. Background threads fetch version
 * info, download files and unpack packages. They hand values to the UI thread through shared
 * fields such as _filename, _notification and _progress, followed by a synchronous Invoke. Grid
 * rows, filePaths and updateFiles are appended and cleared together, so one index names the same
 * file in all three. Closing is blocked while _PreventFormClosing is set.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Net;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public partial class frmUpdate
    {
        /// <summary>
        /// Handlers for the form's own events are attached before InitializeComponent. The control
        /// events are wired by the generated property setters as InitializeComponent assigns each
        /// control.
        /// </summary>
        public frmUpdate()
        {
            FormClosing += frmUpdate_FormClosing;
            KeyUp += frmUpdate_KeyUp;
            Load += frmUpdate_Load;
            InitializeComponent();
        }

        /// <summary>
        /// Walks every running process and returns the name of the first one whose lowercased name
        /// matches the fixed list, or an empty string when none does. btnUpdate_Click refuses to
        /// continue when the result is non-empty.
        /// </summary>
        private string Check4RunningExe()
        {
            string functionReturnValue = "";

            foreach (Process thisProcess in Process.GetProcesses())
            {
                // Reading ProcessName can throw for a process that has exited or can't be queried.
                // The empty catch skips such a process so it does not stop the scan.
                try
                {
                    string procName = thisProcess.ProcessName.ToLower();
                    if (string.Equals(procName, "vokpro") || string.Equals(procName, "vokprod") || string.Equals(procName, "vokserver") || string.Equals(procName, "voklight") || string.Equals(procName, "voklightd") || string.Equals(procName, "vokoff") || string.Equals(procName, "dbreport") || string.Equals(procName, "mstat") || string.Equals(procName, "visadmin"))
                    {
                        // The name keeps its original casing, not the lowercased copy used for
                        // matching.
                        return thisProcess.ProcessName;
                    }
                }
                catch
                {
                }
            }

            return functionReturnValue;
        }

        /// <summary>
        /// Runs the whole update on the UI thread: process check, folder creation, download or
        /// package mode, checksum checks, batch file, then either the external updater or the batch
        /// file. The order matters, because createBatchFile sets corruptFileCount from the statuses
        /// PerformCRCCheck has just written.
        /// </summary>
        private void btnUpdate_Click(object sender, EventArgs e)
        {
            try
            {
                // Reset so that a failure from an earlier attempt does not abort this one;
                // GetFiles sets it again if access is denied.
                _unauthorizedAccess = false;

                string runningExe = Check4RunningExe();
                if (runningExe.Length > 0)
                {
                    Interaction.MsgBox(GlobalFile.Language.GetString("*frmUpdate_RunningProcess") + "\r\n\r\n" + runningExe + ".exe", MsgBoxStyle.Critical);
                    return;
                }

                // Creates the parent folder of each target path before the batch file moves
                // anything there.
                CheckFolders();

                // In package mode UnpackUpdatePackage has already placed the files in temp, so
                // nothing is downloaded. _editorUpdated is forced true so the restart question
                // below is always asked.
                if (!_GetFilesFromUpdatePackage)
                {
                    // GetFiles clears _downloadingFiles in its finally block, so the loop below
                    // ends on success and on every caught failure alike.
                    var downloadThread = new Thread(GetFiles);
                    downloadThread.IsBackground = true;
                    downloadThread.Start();

                    _downloadingFiles = true;

                    // DoEvents keeps the message loop running so the synchronous Invoke calls that
                    // GetFiles makes for output and progress can be served. Without it the worker
                    // would block on Invoke while this loop waits for the worker.
                    while (_downloadingFiles)
                    {
                        Application.DoEvents();
                    }
                }
                else
                    _editorUpdated = true;

                //check if unauthorizedAccess
                if (_unauthorizedAccess)
                {
                    rtbOutput.AppendText(GlobalFile.Language.GetString("*UnauthorizedAccessDownload"));
                    return;
                }

                PerformCRCCheck();
                createBatchFile();

                //Check if all downloads were corrupted
                if (corruptFileCount >= fileCount)
                {
                    // Reached when no ticked file passed its check, e.g. fileCount 3 and
                    // corruptFileCount 3. With fileCount 0 and no corrupt files, 0 >= 0 also ends
                    // the update here.
                    rtbOutput.AppendText("\r\n" + GlobalFile.Language.GetString("*AllFilesCorrupt"));
                    return;
                }
                //If only some downloads are corrupted, inform the user
                else if (corruptFileCount > 0)
                {
                    // Some files failed but at least one passed. The batch file already leaves out
                    // the failed ones, so the update goes on with the rest.
                    rtbOutput.AppendText("\r\n" + GlobalFile.Language.GetString("*SomeFilesCorrupt"));
                }

                //Continue with update
                if (File.Exists(Path.Combine(GlobalFile.AppPath, "updater.exe")))
                {

                    // One Process object serves either the updater or the batch file, depending on
                    // the answer below.
                    var myProcess = new Process();

                    //Ask user if he wants to restart automatically
                    string notification = GlobalFile.Language.GetString("*restartEditor");
                    if (corruptFileCount > 0)
                    {
                        notification = notification + "\r\n" + GlobalFile.Language.GetString("*restartEditorCorruptFiles");
                    }
                    // The question is only asked when _editorUpdated is set, meaning an
                    // editor-related file was ticked or package mode is active. Otherwise the
                    // answer is taken as No and the batch file route is used.
                    MsgBoxResult result;
                    if (_editorUpdated)
                        result = Interaction.MsgBox(notification, MsgBoxStyle.Question | MsgBoxStyle.YesNo);
                    else
                        result = MsgBoxResult.No;

                    if (result == MsgBoxResult.Yes)
                    {
                        // The updater is started with "-s", and this form and the main form are
                        // closed right away, so the external program replaces the files.
                        myProcess.StartInfo.FileName = Path.Combine(GlobalFile.AppPath, "updater.exe");
                        myProcess.StartInfo.Arguments = "-s";
                        myProcess.StartInfo.UseShellExecute = true;
                        myProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
                        myProcess.Start();
                        Close();
                        GlobalFile.frmMain0.Close();
                    }
                    else
                    {
                        // The No path runs update.bat written by createBatchFile. The form is
                        // hidden while the finish message is shown and is then closed.
                        string batPath = Path.Combine(GlobalFile.AppPath, "update.bat");

                        if (File.Exists(batPath))
                        {
                            myProcess.StartInfo.FileName = batPath;
                            myProcess.StartInfo.UseShellExecute = true;
                            myProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
                            myProcess.Start();
                            Visible = false;
                            Interaction.MsgBox(GlobalFile.Language.GetString("*frmUpdate_UpdateFinished"), MsgBoxStyle.Information);
                            Close();
                        }
                        else
                        {
                            Interaction.MsgBox(GlobalFile.Language.GetString("*UpdateFailed"), MsgBoxStyle.Exclamation);
                        }
                    }

                }
                else
                {
                    Interaction.MsgBox(GlobalFile.Language.GetString("*UpdaterNotFound"), MsgBoxStyle.Exclamation);
                }
            }
            catch (Exception ex)
            {
                // Any exception in the sequence is logged and reported with the same generic
                // failure message.
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(GlobalFile.Language.GetString("*UpdateFailed"), MsgBoxStyle.Exclamation);
            }
        }

        #region Properties

        /// <summary>
        /// Base address to which vInfo and each file name are appended directly, so it has to end
        /// with a separator for the resulting URLs to be valid.
        /// </summary>
        private string url = GlobalFile.UpdateURL;
        private string vInfo = "CALLAROVersionInfo.txt";

        /// <summary>
        /// Number of ticked rows. The CellValueChanged handler changes it, load and package opening
        /// reset it, and GetFiles recounts it before downloading.
        /// </summary>
        private int fileCount = 0;
        /// <summary>
        /// Set by createBatchFile to the number of ticked rows whose UpdateFile status is not OK.
        /// </summary>
        private int corruptFileCount = 0;
        /// <summary>
        /// Target paths in grid-row order. filePaths[i], updateFiles[i] and grid row i are kept
        /// describing the same file, and createBatchFile and PerformCRCCheck rely on that.
        /// </summary>
        private List<string> filePaths = new List<string>();

        private List<UpdateFile> updateFiles = new List<UpdateFile>();
        /// <summary>
        /// Polled by btnUpdate_Click while GetFiles runs. It stays true until GetFiles' finally
        /// block clears it.
        /// </summary>
        private bool _downloadingFiles;
        private bool _unauthorizedAccess = false;
        /// <summary>
        /// These handoff fields are written by a worker thread right before a synchronous Invoke
        /// and read by the UI-thread method that the Invoke runs.
        /// </summary>
        private int _progress = 0;
        private string _filename = string.Empty;
        private string _currentVersion = string.Empty;
        private string _onlineVersion = string.Empty;
        private string _finalPath = string.Empty;
        private string _crc = string.Empty;
        private string _notification = string.Empty;
        /// <summary>
        /// While true, FormClosing cancels every close, including the one from Escape.
        /// </summary>
        private bool _PreventFormClosing = false;
        private bool _editorUpdated = false;
        /// <summary>
        /// Set once a package has been chosen and not cleared afterwards, so later clicks on the
        /// update button skip the download.
        /// </summary>
        private bool _GetFilesFromUpdatePackage = false;
        /// <summary>
        /// Written by the unpack thread and read by UpdatePackageLoaded, which resets it.
        /// </summary>
        private bool _unpackSuccess = false;

        #endregion

        /// <summary>
        /// Cancels the close while a worker holds the form locked; otherwise saves the form state
        /// through GlobalFile before closing.
        /// </summary>
        private void frmUpdate_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (_PreventFormClosing == true)
            {
                e.Cancel = true;
                return;
            }
            GlobalFile.SaveFormState(this);
        }

        /// <summary>
        /// The designer sets KeyPreview, so Escape closes the form whichever control has focus. The
        /// close still passes through the FormClosing guard.
        /// </summary>
        private void frmUpdate_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
                Close();
        }

        /// <summary>
        /// Restores the saved form state, translates the title, column headers and control texts,
        /// and makes sure a temp folder exists. It then takes one of three paths: report the temp
        /// folder error, offer a package when there is no online connection, or start
        /// getVersionInfo on a background thread.
        /// </summary>
        private void frmUpdate_Load(object sender, EventArgs e)
        {
            GlobalFile.LoadFormState(this);

            Text = GlobalFile.Language.GetString("*Help_Update");
            Icon = Icon.FromHandle(My.Resources.Resources._16x16_Update.GetHicon());

            // DataGridView gleich beim Starten "übersetzen"
            foreach (DataGridViewColumn col in dgvVersionInfo.Columns)
                col.HeaderCell.Value = GlobalFile.Language.GetString(Conversions.ToString(col.HeaderCell.Value));
            // Each header is translated by passing its current key text to GetString. The rows are
            // cleared so the grid starts empty.
            dgvVersionInfo.Rows.Clear();

            rtbOutput.Text = string.Empty;
            fileCount = 0;

            // ALLE Control (auch in den GroupBox) übersetzen
            foreach (Control ctrl in Controls)
            {
                // Only the form's direct controls and their direct children are translated.
                // Controls nested deeper keep their key text.
                ctrl.Text = GlobalFile.Language.GetString(ctrl.Text);
                foreach (Control subCtrl in ctrl.Controls)
                    subCtrl.Text = GlobalFile.Language.GetString(subCtrl.Text);
            }

            // Set only when creating the temp folder was refused. Other failures are logged and
            // the load continues.
            bool unAuthTemp = false;

            //check if temp folder exists and create it
            if (!Directory.Exists(GlobalFile.AppPath + "temp"))
            {
                try
                {
                    Directory.CreateDirectory(GlobalFile.AppPath + "temp");
                }
                catch (UnauthorizedAccessException e2)
                {
                    unAuthTemp = true;
                }
                catch (Exception ex)
                {
                    GlobalFile.WriteToErrorLog(ex.ToString());
                }
            }

            if (unAuthTemp == true)
            {
                rtbOutput.AppendText(GlobalFile.Language.GetString("*ErrorCreatingTempFolder"));
            }
            else if (GlobalFile.NoOnlineConnection)
            {
                // Package mode is offered only when GlobalFile reports no online connection.
                // Otherwise the button stays hidden and disabled as the designer set it.
                btnUdateFromFile.Enabled = true;
                btnUdateFromFile.Visible = true;
            }
            else
            {
                // Runs on a background thread, so the form stays responsive while the version file
                // and change logs download. IsBackground lets the process end even if the thread
                // is still running.
                var versionInfoThread = new Thread(getVersionInfo);
                versionInfoThread.IsBackground = true;
                versionInfoThread.Start();
            }
        }

        /// <summary>
        /// Any exception leaves the loop silently, so folders for the remaining paths are not
        /// created.
        /// </summary>
        private void CheckFolders()
        {
            try
            {
                foreach (string path in filePaths)
                {
                    if (!Directory.Exists(Path.GetDirectoryName(path)))
                    {
                        Directory.CreateDirectory(Path.GetDirectoryName(path));
                    }
                }
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// Runs ThreadAddNewUpdateFile on the UI thread. Invoke waits until it has finished, so the
        /// worker may clear the handoff fields as soon as this returns.
        /// </summary>
        private void OnThreadAddNewUpdateFile()
        {
            var monitor = new EventHandler(ThreadAddNewUpdateFile);
            Invoke(monitor);
        }

        /// <summary>
        /// Appends a grid row from the handoff fields: the file name in the row header, the local
        /// and remote versions in columns 0 and 1, and a ticked checkbox in column 2. filePaths and
        /// updateFiles are appended in the same call to keep their indexes aligned with the rows.
        /// </summary>
        private void ThreadAddNewUpdateFile(object sender, EventArgs e)
        {
            try
            {
                this.dgvVersionInfo.Rows.Add();
                this.dgvVersionInfo.Rows[this.dgvVersionInfo.RowCount - 1].HeaderCell.Value = _filename;
                this.dgvVersionInfo[0, this.dgvVersionInfo.RowCount - 1].Value = _currentVersion;
                this.dgvVersionInfo[1, this.dgvVersionInfo.RowCount - 1].Value = _onlineVersion;
                this.dgvVersionInfo[2, this.dgvVersionInfo.RowCount - 1].Value = true;
                filePaths.Add(_finalPath);
                // The expected download location is temp under AppPath plus the bare file name,
                // the same place GetFiles writes to.
                updateFiles.Add(new UpdateFile(_finalPath, _filename, Path.Combine(GlobalFile.AppPath, "temp", _filename), _crc));
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }

        private void OnThreadSetProgress()
        {
            var monitor = new EventHandler(ThreadSetProgress);
            Invoke(monitor);
        }

        /// <summary>
        /// Clamps _progress into the bar's range before assigning it, because ProgressBar.Value
        /// throws for numbers outside Minimum..Maximum. With 0..100, a value of 120 shows as 100.
        /// </summary>
        private void ThreadSetProgress(object sender, EventArgs e)
        {
            //check if progress is withing boundaries
            if (_progress < prgProgress.Minimum)
            {
                prgProgress.Value = prgProgress.Minimum;
            }
            else if (_progress > prgProgress.Maximum)
            {
                prgProgress.Value = prgProgress.Maximum;
            }
            else
                prgProgress.Value = _progress;
        }

        /// <summary>
        /// Appends _notification to the output box on the UI thread. The caller clears or
        /// overwrites the field afterwards.
        /// </summary>
        private void OnThreadSetOutput()
        {
            var monitor = new EventHandler(ThreadSetOutput);
            Invoke(monitor);
        }

        private void ThreadSetOutput(object sender, EventArgs e)
        {
            try
            {
                rtbOutput.AppendText(_notification);
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }

        private void OnThreadStarted()
        {
            var monitor = new EventHandler(ThreadStarted);
            Invoke(monitor);
        }

        /// <summary>
        /// Locks the form for the version check: hides the control box, blocks closing, disables
        /// the selection and close buttons and switches the progress bar to marquee.
        /// </summary>
        private void ThreadStarted(object sender, EventArgs e)
        {
            try
            {
                //lock form until download has finished
                ControlBox = false;
                _PreventFormClosing = true;
                btnSelectAll.Enabled = false;
                btnInvertSelection.Enabled = false;
                btnClose.Enabled = false;

                //Config Progressbar
                prgProgress.Style = ProgressBarStyle.Marquee;

                rtbOutput.AppendText(GlobalFile.Language.GetString("*frmUpdate_fetchingVersionInfo") + "\r\n");
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }

        private void OnThreadFinished()
        {
            var monitor = new EventHandler(ThreadFinished);
            Invoke(monitor);
        }

        /// <summary>
        /// Undoes ThreadStarted. The update button is enabled only when at least one row was added.
        /// </summary>
        private void ThreadFinished(object sender, EventArgs e)
        {
            try
            {
                //unlock form
                ControlBox = true;
                _PreventFormClosing = false;
                btnSelectAll.Enabled = true;
                btnInvertSelection.Enabled = true;
                btnClose.Enabled = true;
                if ((dgvVersionInfo.RowCount > 0))
                    btnUpdate.Enabled = true;

                //Config Progressbar
                prgProgress.Style = ProgressBarStyle.Blocks;

            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }

        /// <summary>
        /// Runs on a background thread. It downloads the version file into temp, parses it line by
        /// line and adds a row for each file that is newer on the server. It then fetches German
        /// and English change logs for every listed file and reports the result. The finally block
        /// unlocks the form and releases the reader and the client.
        /// </summary>
        private void getVersionInfo()
        {
            OnThreadStarted();

            WebClient wc = null;
            StreamReader reader = null;

            try
            {
                wc = new WebClient();
                // With a proxy enabled and no address configured, the system default proxy is
                // used; otherwise the given address is used. The configured credentials apply in
                // both cases. Setting Proxy to null makes WebClient connect directly.
                if (GlobalFile.UseProxy)
                {
                    WebProxy wp;
                    if (GlobalFile.ProxyIP == null || string.Equals(GlobalFile.ProxyIP, string.Empty))
                        wp = WebProxy.GetDefaultProxy();
                    else
                        wp = new WebProxy(GlobalFile.ProxyIP);

                    wp.Credentials = new NetworkCredential(GlobalFile.ProxyUser, GlobalFile.ProxyPwd, GlobalFile.ProxyDomain);
                    wc.Proxy = wp;
                }
                else
                {
                    wc.Proxy = null;
                }

                //load update info file
                wc.DownloadFile(url + vInfo, Path.Combine(GlobalFile.AppPath, "temp", "CALLAROVersionInfo.txt"));

                //open update info file and read each line and compare version info
                //if version is similar or less than current version -> no update
                //if version is higher -> update is available, add to update list and version list
                reader = new StreamReader(Path.Combine(GlobalFile.AppPath, "temp", "CALLAROVersionInfo.txt"));
                while (reader.Peek() != -1)
                {
                    string line = reader.ReadLine();
                    // Lines starting with "##" and blank lines are skipped. Every other line is
                    // split on '#' into relative path, remote version and checksum.
                    if (!(line.StartsWith("##") | string.Equals(line.TrimEnd(), string.Empty)))
                    {
                        // 1.update_callaro/LanneTec.exe#11.0.0.0#192672577CA24F436C7EC760A963C666
                        string[] info = line.Split(new[] { '#' });

                        //check if file exists
                        string currentVersion = GetFileVersionInfo(GlobalFile.AppPath + info[0], "v");
                        var onlineVersion = info[1];

                        // For a missing file, GetFileVersionInfo returns the localized
                        // no-such-file text, which both compare methods treat as outdated. An
                        // empty or null version, as from an executable without a version resource,
                        // becomes 1.0.0.0.
                        if ((currentVersion == null) || string.Equals(currentVersion, string.Empty))
                        {
                            currentVersion = "1.0.0.0";
                        }

                        //compare file versions
                        bool compareResult;

                        // Executables and libraries are compared by dotted version numbers. Any
                        // other file is compared by the last-write time that GetFileVersionInfo
                        // returns for non-executables, even though "v" is requested.
                        if (string.Equals(Path.GetExtension(info[0]).ToLower(), ".exe") || string.Equals(Path.GetExtension(info[0]).ToLower(), ".dll"))
                            compareResult = CompareExeDLL(currentVersion, onlineVersion);
                        else
                            compareResult = CompareTextFile(currentVersion, onlineVersion);

                        if (compareResult == true)
                        {
                            // The file name is the part after the last backslash, so a path
                            // "sub\a.dll" gives "a.dll". The final path joins AppPath with the
                            // full relative path.
                            var filename = info[0].Substring(info[0].LastIndexOf(@"\") + 1);
                            var finalPath = Path.Combine(GlobalFile.AppPath, info[0]);
                            _filename = filename;
                            _currentVersion = currentVersion;
                            _onlineVersion = onlineVersion;
                            _finalPath = finalPath;
                            _crc = info[2];
                            // The handoff fields are filled, read by the UI thread during the
                            // synchronous Invoke, then cleared for the next line.
                            OnThreadAddNewUpdateFile();
                            _filename = string.Empty;
                            _currentVersion = string.Empty;
                            _onlineVersion = string.Empty;
                            _finalPath = string.Empty;
                            _crc = string.Empty;
                        }
                    }
                }

                //Change Log Dateien herunterladen
                if (!Directory.Exists(Path.Combine(GlobalFile.AppPath, "ChangeLogs")))
                {
                    try
                    {
                        Directory.CreateDirectory(Path.Combine(GlobalFile.AppPath, "ChangeLogs"));
                    }
                    catch (Exception ex)
                    {
                        GlobalFile.WriteToErrorLog(ex.ToString());
                    }
                }

                // The existence check is repeated because creating the folder may have failed; in
                // that case change logs are skipped entirely.
                if (Directory.Exists(Path.Combine(GlobalFile.AppPath, "ChangeLogs")))
                {
                    foreach (UpdateFile uf in updateFiles)
                    {
                        // Change logs sit in a ChangeLogs folder under the update URL, named after
                        // the file with a _de or _en suffix. ShowChangeLog later reads the local
                        // copies.
                        string LinkDE = url + "ChangeLogs/" + uf.FileName + "_de.txt";
                        string LinkEN = url + "ChangeLogs/" + uf.FileName + "_en.txt";
                        string WriteDE = Path.Combine(GlobalFile.AppPath, "ChangeLogs", uf.FileName + "_de.txt");
                        string WriteEN = Path.Combine(GlobalFile.AppPath, "ChangeLogs", uf.FileName + "_en.txt");

                        // nur Dateien downloaden die es auf dem SERVER auch gibt, wenn nicht -> FEHLER!!
                        try
                        {
                            // A log that does not exist on the server throws. The exception is
                            // swallowed so the other logs still download.
                            wc.DownloadFile(LinkDE, WriteDE);
                        }
                        catch (Exception wexp)
                        {
                            // die Datei ist auf dem Server nicht vorhanden
                        }

                        try
                        {
                            wc.DownloadFile(LinkEN, WriteEN);
                        }
                        catch (Exception wexp)
                        {
                            // die Datei ist auf dem Server nicht vorhanden
                        }
                    }
                }

                // Reports the number of ticked rows counted in fileCount, or that everything is
                // current when it is zero.
                if (fileCount > 0)
                {
                    _notification = fileCount + " " + GlobalFile.Language.GetString("*updatesAvailable");
                    OnThreadSetOutput();
                    _notification = string.Empty;
                }
                else
                {
                    _notification = GlobalFile.Language.GetString("*allUpToDate");
                    OnThreadSetOutput();
                }

            }
            catch (ThreadAbortException thrAbrtEx)
            {
                //Thread was aborted because form is closing
                GlobalFile.WriteToErrorLog(((Exception)thrAbrtEx).ToString());
            }
            catch (Exception ex)
            {
                //Error while Fetching Version Info, e.g. no internet connection
                _notification = GlobalFile.Language.GetString("*ErrorFetchingVersionInfo");
                // Any other failure, such as no connection, is shown in the output box as well as
                // logged. Rows already added stay in the grid.
                OnThreadSetOutput();
                _notification = string.Empty;
                //print exception to error log
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
            finally
            {
                // Sits in finally, so the form is unlocked whether the check succeeded or failed.
                OnThreadFinished();

                //cleanup
                if (reader != null)
                {
                    reader.Close();
                    reader.Dispose();
                    reader = null;
                }
                if (wc != null)
                {
                    wc.Dispose();
                    wc = null;
                }
            }
        }

        /// <summary>
        /// Returns true when the local file is missing, or when both texts parse in the exact
        /// day.month.year hour:minute:second format and the local time is earlier. If either text
        /// fails to parse, the file counts as current.
        /// </summary>
        private bool CompareTextFile(string LocalFileDate, string RemoteFileDate)
        {
            if (string.Equals(LocalFileDate, GlobalFile.Language.GetString("*NoSuchFile")))
            {
                return true;
            }

            if (DateTime.TryParseExact(LocalFileDate, "dd.MM.yyyy HH:mm:ss", CultureInfo.CurrentCulture, DateTimeStyles.None, out var localDate) && DateTime.TryParseExact(RemoteFileDate, "dd.MM.yyyy HH:mm:ss", CultureInfo.CurrentCulture, DateTimeStyles.None, out var remoteDate) && DateTime.Compare(localDate, remoteDate) < 0)
                return true;

            return false;
        }

        private bool CompareExeDLL(string localFileVersion, string RemoteFileVersion)
        {
            if (string.Equals(localFileVersion, GlobalFile.Language.GetString("*NoSuchFile")))
            {
                return true;
            }

            try
            {
                string[] localVersion = localFileVersion.Split(new[] { '.' });
                string[] remoteVersion = RemoteFileVersion.Split(new[] { '.' });
                int minCount = Math.Min(localVersion.Length, remoteVersion.Length);

                for (int i = 0, loopTo = minCount - 1; i <= loopTo; i++)
                {
                    if (int.TryParse(localVersion[i], out int localPart) && int.TryParse(remoteVersion[i], out int remotePart))
                    {
                        if (localPart > remotePart)
                            return false;

                        if (remotePart > localPart)
                            return true;
                    }
                    else
                        return false;
                }

                return remoteVersion.Length > localVersion.Length;
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                return false;
            }
        }

        /// <summary>
        /// Returns the localized no-such-file text when the file is missing. For .exe and .dll, the
        /// mode selects the version resource text, "v" plus version and last-write time, or the
        /// last-write time alone; an unknown mode leaves an empty string. Every other file type
        /// gets its last-write time in a fixed day.month.year format regardless of mode, which is
        /// the format CompareTextFile parses.
        /// </summary>
        private string GetFileVersionInfo(string sFilename, string Version_Or_Build = "vb")
        {
            if (!File.Exists(sFilename))
                return GlobalFile.Language.GetString("*NoSuchFile");

            string version = "";

            string fileExtension = Path.GetExtension(sFilename).ToLower();
            if (string.Equals(fileExtension, ".exe") || string.Equals(fileExtension, ".dll"))
            {

                var fvi = FileVersionInfo.GetVersionInfo(sFilename);
                switch (Version_Or_Build)
                {
                    case "vb":  // get File-Version Number + Build Date
                        {
                            version = "v" + fvi.FileVersion + " b." + File.GetLastWriteTime(sFilename);
                            break;
                        }

                    case "v":  // get File-Version Number
                        {
                            version = fvi.FileVersion;
                            break;
                        }

                    case "b":  // get Build Date
                        {
                            version = File.GetLastWriteTime(sFilename).ToString();  // 19.05.2004 15:56:56
                            break;
                        }
                }
            }
            else
            {

                var fi = new FileInfo(sFilename);
                version = fi.LastWriteTime.ToString("dd.MM.yyyy HH:mm:ss");// 19.05.2004 15:56:56
            }

            return version;
        }

        #region ButtonClick_Events

        /// <summary>
        /// Deletes the temp folder and its downloads, ignoring failures, then closes. The button is
        /// disabled while a worker holds the form locked.
        /// </summary>
        private void btnClose_Click(object sender, EventArgs e)
        {
            string tempFolder;

            try
            {
                tempFolder = GlobalFile.AppPath + "temp";
                if (Directory.Exists(tempFolder))
                    Directory.Delete(tempFolder, true);
            }
            catch (Exception awexp)
            {
            }

            tempFolder = null;

            Close();
        }

        #endregion

        /// <summary>
        /// Runs on a background thread. It recounts ticked rows into fileCount, downloads each
        /// ticked file from the update URL into temp and advances the progress bar after each one.
        /// It also fetches the language file when an editor-related or language-related file is
        /// among them. Downloads use the bare file name from the row header, not the relative path.
        /// </summary>
        private void GetFiles()
        {
            WebClient wc = null;

            try
            {
                wc = new WebClient();
                int i = 1;
                bool languageUpdate = false;

                //setup proxy
                if (GlobalFile.UseProxy)
                {
                    WebProxy wp;
                    if (GlobalFile.ProxyIP == null || string.Equals(GlobalFile.ProxyIP, string.Empty))
                        wp = WebProxy.GetDefaultProxy();
                    else
                        wp = new WebProxy(GlobalFile.ProxyIP);

                    wp.Credentials = new NetworkCredential(GlobalFile.ProxyUser, GlobalFile.ProxyPwd, GlobalFile.ProxyDomain);
                    wc.Proxy = wp;
                }
                else
                {
                    wc.Proxy = null;
                }

                //get # of download files
                fileCount = 0;
                // Column 2 is the checkbox column. The count is needed before the loop so each
                // step's percentage can be computed.
                for (int n = 0, loopTo = dgvVersionInfo.RowCount - 1; n <= loopTo; n++)
                {
                    if (Operators.ConditionalCompareObjectEqual(dgvVersionInfo[2, n].Value, true, false))
                        fileCount = fileCount + 1;
                }
                // Reset so that only the files ticked in this run decide whether the restart
                // question and the language file move happen.
                _editorUpdated = false;

                foreach (DataGridViewRow rowInfo in (IEnumerable)dgvVersionInfo.Rows)
                {
                    if (Operators.ConditionalCompareObjectEqual(rowInfo.Cells["clmUpdate"].Value, true, false))
                    {
                        string fileName = rowInfo.HeaderCell.Value.ToString();

                        // Names are compared case-insensitively. Strings.Right takes the last
                        // three characters, so any name ending in ".fb" in any casing also marks
                        // an editor update.
                        if (string.Compare(fileName, "CALLARO_Editor.exe", true) == 0)
                            _editorUpdated = true;
                        if (string.Equals(Strings.Right(fileName, 3).ToLower(), ".fb"))
                            _editorUpdated = true;
                        if (string.Compare(fileName, "FB_Interfaces.dll", true) == 0)
                            _editorUpdated = true;
                        if (string.Compare(fileName, "LanneTec_DNE.exe", true) == 0)
                            languageUpdate = true;

                        _notification = "\r\n" + GlobalFile.Language.GetString("*Downloading") + " " + fileName + "...";
                        OnThreadSetOutput();
                        wc.DownloadFile(url + fileName, Path.Combine(GlobalFile.AppPath, "temp", fileName));
                        // i counts finished files from 1, so with three ticked files the bar goes
                        // to 33, 67, then 100.
                        _progress = (int)Math.Round(i / (double)fileCount * 100d);
                        OnThreadSetProgress();
                        i = i + 1;
                    }
                }

                if (_editorUpdated || languageUpdate)
                {
                    // The language file is stored in temp so createBatchFile can move it to
                    // SysPath.
                    wc.DownloadFile(url + "VLanguage.ini", GlobalFile.AppPath + "temp\\VLanguage.ini");
                }
            }
            catch (ThreadAbortException thrAbrtEx)
            {
                //Thread was aborted because form is closing
                GlobalFile.WriteToErrorLog(((Exception)thrAbrtEx).ToString());
            }
            catch (WebException wbExc)
            {
                // An access error wrapped in a WebException sets the same flag as a direct
                // UnauthorizedAccessException. btnUpdate_Click then stops before the checksum
                // checks.
                if (wbExc.GetBaseException() is UnauthorizedAccessException)
                {
                    _unauthorizedAccess = true;
                }

                GlobalFile.WriteToErrorLog(wbExc.ToString());
            }
            catch (UnauthorizedAccessException unAuthExc)
            {
                _unauthorizedAccess = true;
                GlobalFile.WriteToErrorLog(unAuthExc.ToString());
            }
            catch (Exception ex)
            {
                //view notification
                _notification = GlobalFile.Language.GetString("*ErrorDownloadingFile");
                // Other failures only add a message to the output. Files downloaded before the
                // failure stay in temp, and btnUpdate_Click goes on to the checksum checks.
                OnThreadSetOutput();
            }
            finally
            {
                // This must run on every exit, because it releases the waiting loop in
                // btnUpdate_Click.
                _downloadingFiles = false;
                if (wc != null)
                {
                    wc.Dispose();
                    wc = null;
                }
            }
        }

        /// <summary>
        /// Writes update.bat in AppPath. For each ticked row whose UpdateFile status is OK, it adds
        /// a move from temp to the matching filePaths entry; ticked rows with any other status are
        /// only counted. A move for the language file is added when the language-related file or an
        /// editor file was included. The script ends by deleting the temp folder, which also
        /// discards files that failed their check.
        /// </summary>
        private void createBatchFile()
        {
            bool isLannetec_DNE;

            try
            {
                isLannetec_DNE = false;
                // Reset because the count is rebuilt on every call.
                corruptFileCount = 0;

                // Write new bat
                var sw = new StreamWriter(GlobalFile.AppPath + "update.bat");
                sw.WriteLine("@echo off");
                foreach (DataGridViewRow rowInfo in (IEnumerable)dgvVersionInfo.Rows)
                {
                    if (Operators.ConditionalCompareObjectEqual(rowInfo.Cells[2].Value, true, false))
                    {
                        // updateFiles is indexed by row index, which holds because rows and list
                        // entries are added in the same order and cleared together.
                        if (updateFiles[rowInfo.Index].Status == FileStatus.OK)
                        {
                            if (string.Compare(rowInfo.HeaderCell.Value.ToString().Trim(), "LanneTec_DNE.exe", true) == 0)
                                isLannetec_DNE = true;

                            string tempDir = GlobalFile.AppPath + "temp\\" + rowInfo.HeaderCell.Value.ToString();
                            sw.WriteLine("echo Updating " + rowInfo.HeaderCell.Value.ToString());
                            // move /Y overwrites the target without prompting. Both paths are
                            // quoted so spaces in folder names work.
                            sw.WriteLine("move /Y \"" + tempDir + "\" \"" + filePaths[rowInfo.Index] + "\"");
                            sw.WriteLine();

                        }
                        else
                        {
                            corruptFileCount = corruptFileCount + 1;
                        }
                    }
                }

                //VisAMDNE or editor files have been updated, include language files
                //move language files from temp to application path
                if (isLannetec_DNE || _editorUpdated)
                {
                    sw.WriteLine("echo Updating VLanguage.ini");
                    sw.WriteLine("move /Y \"" + GlobalFile.AppPath + "temp\\" + "VLanguage.ini\" \"" + GlobalFile.SysPath + "VLanguage.ini\"");
                    sw.WriteLine();
                }

                //add ending procedure (deleting temp folder, including remaining downloaded files)
                sw.WriteLine("echo Cleaning Up...");
                sw.WriteLine("rmdir /S /Q \"" + GlobalFile.AppPath + "temp" + "\"");

                sw.Close();
                sw.Dispose();
                sw = null;
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }

        /// <summary>
        /// Ticks every row in the grid.
        /// </summary>
        private void btnSelectAll_Click(object sender, EventArgs e)
        {
            foreach (DataGridViewRow row in (IEnumerable)dgvVersionInfo.Rows)
                row.Cells[2].Value = true;
        }

        /// <summary>
        /// Flips each row's tick. A cell holding anything other than true, including an unset
        /// value, becomes true.
        /// </summary>
        private void btnInvertSelection_Click(object sender, EventArgs e)
        {
            foreach (DataGridViewRow row in (IEnumerable)dgvVersionInfo.Rows)
            {
                if (Operators.ConditionalCompareObjectEqual(row.Cells[2].Value, true, false))
                    row.Cells[2].Value = false;
                else
                    row.Cells[2].Value = true;
            }
        }

        /// <summary>
        /// Shows the change log for one file in a read-only dialog. It picks the _de file when the
        /// UI language is German and the _en file otherwise, and shows nothing when that file is
        /// absent.
        /// </summary>
        private void ShowChangeLog(string filename)
        {
            try
            {
                Lang Sprache = GlobalFile.Language.Sprache;
                string Path;
                if (Sprache == Lang.Deutsch)
                {
                    Path = System.IO.Path.Combine(GlobalFile.AppPath, "ChangeLogs\\" + filename + "_de.txt");
                }
                else
                {
                    Path = System.IO.Path.Combine(GlobalFile.AppPath, "ChangeLogs\\" + filename + "_en.txt");
                }

                if (File.Exists(Path))
                {
                    List<LogEntry> logentries = new List<LogEntry>();
                    FileStream FileStrm;
                    byte[] b;
                    int i, j, loopTo, loopTo1;
                    string[] aEntrys, aEntry;
                    string entry;
                    try
                    {
                        FileStrm = new FileStream(Path, FileMode.Open, FileAccess.Read);
                        // The buffer size Length - 1 + 1 equals the file length, so the whole file
                        // is read in one call.
                        b = new byte[(int)FileStrm.Length - 1 + 1];
                        FileStrm.Read(b, 0, (int)FileStrm.Length);
                        FileStrm.Close();
                        FileStrm.Dispose();
                        FileStrm = null;
                        // The file is decoded as UTF-16 and split on '#', and the text before the
                        // first '#' is dropped. Each entry is split on '\r': the first part is the
                        // version, and the rest are trimmed of the leftover '\n' and joined with
                        // CRLF. For "#1.2\r\nfixed\r\n" this gives version "1.2" and the text
                        // "fixed" followed by two line breaks.
                        aEntrys = (Encoding.Unicode.GetString(b)).Split('#');
                        if (aEntrys is object)
                        {
                            for (i = 1, loopTo = aEntrys.Length - 1; i <= loopTo; i++)
                            {
                                entry = string.Empty;
                                aEntry = aEntrys[i].Split('\r');
                                for (j = 1, loopTo1 = aEntry.Length - 1; j <= loopTo1; j++)
                                    entry = entry + aEntry[j].Trim() + "\r\n";
                                logentries.Add(new LogEntry(aEntry[0], entry));
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        aEntrys = null;
                        aEntry = null;
                        entry = null;
                        logentries = null;
                    }

                    // Entries are appended in file order, and ReadOnly keeps the shown text from
                    // being edited.
                    var frmHinweise1 = new frmHinweise(GlobalFile.Language.GetString("*Project_Properties_Projekt_Info_ChangeLog"));
                    for (int k = 0, loopTo2 = logentries.Count - 1; k <= loopTo2; k++)
                    {
                        frmHinweise1.RichTextBox1.AppendText(logentries[k].GetVersionAndComment());
                        frmHinweise1.RichTextBox1.ReadOnly = true;
                    }

                    frmHinweise1.ShowDialog();
                    frmHinweise1.Dispose();
                    frmHinweise1 = null;
                    aEntrys = null;
                    aEntry = null;
                    entry = null;
                    logentries = null;
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }

        /// <summary>
        /// A left double-click on a data row opens the change log of the file named in that row's
        /// header; RowIndex -1 is the header row.
        /// </summary>
        private void dgvVersionInfo_CellMouseDoubleClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            if (e.RowIndex >= 0 & e.Button == MouseButtons.Left)
            {
                ShowChangeLog(dgvVersionInfo.Rows[e.RowIndex].HeaderCell.Value.ToString());
            }
        }

        /// <summary>
        /// A checkbox edit normally commits only when the cell loses focus. Ending and committing
        /// the edit on mouse-up makes CellValueChanged fire at once, so fileCount and the update
        /// button follow each click.
        /// </summary>
        private void dgvVersionInfo_CellMouseUp(object sender, DataGridViewCellMouseEventArgs e)
        {
            if (e.ColumnIndex == 2)
            {
                dgvVersionInfo.EndEdit();
                dgvVersionInfo.CommitEdit(DataGridViewDataErrorContexts.Commit);
            }
        }

        /// <summary>
        /// Keeps fileCount in step with the ticks in column 2: +1 when a cell becomes true, -1
        /// otherwise. The update button is only toggled while no worker holds the form locked,
        /// because ThreadFinished and UpdatePackageLoaded set it themselves at the end.
        /// </summary>
        private void dgvVersionInfo_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            if (e.ColumnIndex == 2 && e.RowIndex >= 0)
            {
                if (Operators.ConditionalCompareObjectEqual(dgvVersionInfo[e.ColumnIndex, e.RowIndex].Value, true, false))
                    fileCount = fileCount + 1;
                else
                    fileCount = fileCount - 1;
                if (!_PreventFormClosing)
                {
                    if (fileCount > 0)
                        btnUpdate.Enabled = true;
                    else
                        btnUpdate.Enabled = false;
                }
            }
        }

        /// <summary>
        /// Runs on the UI thread after downloading. For each ticked row it checks the matching
        /// UpdateFile against its checksum and prints the resulting status, which createBatchFile
        /// reads afterwards.
        /// </summary>
        private void PerformCRCCheck()
        {
            foreach (DataGridViewRow rowInfo in (IEnumerable)dgvVersionInfo.Rows)
            {
                if (Operators.ConditionalCompareObjectEqual(rowInfo.Cells[2].Value, true, false))
                {
                    UpdateFile uf = updateFiles[rowInfo.Index];
                    rtbOutput.AppendText("\r\n" + GlobalFile.Language.GetString("*CheckingFile") + " " + uf.FileName + "... ");

                    uf.VerifyCRC();
                    rtbOutput.AppendText(uf.Status.ToString());
                }
            }
        }

        /// <summary>
        /// Lets the user pick a .vup package. It then clears the grid, filePaths, updateFiles, the
        /// output and fileCount together so their indexes stay aligned, locks the form and unpacks
        /// on a background thread. Cancelling the dialog changes nothing.
        /// </summary>
        private void btnUdateFromFile_Click(object sender, EventArgs e)
        {
            OpenFileDialog ofd = new OpenFileDialog();
            ofd.Filter = GlobalFile.Language.GetString("*frmUpdate_LanneTecUpdatePackages") + "|*.vup";

            DialogResult result = ofd.ShowDialog();

            if (result == DialogResult.OK)
            {
                // Once set, btnUpdate_Click skips downloading and uses the unpacked files.
                _GetFilesFromUpdatePackage = true;

                //Clear prev. variables
                if (updateFiles == null)
                {
                    updateFiles = new List<UpdateFile>();
                }
                else
                {
                    updateFiles.Clear();
                }

                dgvVersionInfo.Rows.Clear();
                filePaths.Clear();
                rtbOutput.Text = string.Empty;
                fileCount = 0;
                rtbOutput.AppendText(GlobalFile.Language.GetString("*frmUpdate_ReadingPackageInfo") + "\r\n");

                //Toggle controls
                btnUdateFromFile.Enabled = false;
                btnSelectAll.Enabled = false;
                btnInvertSelection.Enabled = false;
                btnUpdate.Enabled = false;
                btnClose.Enabled = false;
                _PreventFormClosing = true;

                //Config Progressbar
                prgProgress.Style = ProgressBarStyle.Marquee;

                var unpackThread = new Thread(new ParameterizedThreadStart(UnpackUpdatePackage));
                unpackThread.IsBackground = true;
                unpackThread.Start(ofd.FileName);
            }

            ofd.Dispose();
            ofd = null;
        }

        /// <summary>
        /// Runs UpdatePackageLoaded on the UI thread and waits for it to finish.
        /// </summary>
        public void OnUpdatePackageLoaded()
        {
            var monitor = new EventHandler(UpdatePackageLoaded);
            Invoke(monitor);
        }

        /// <summary>
        /// Runs on the UI thread after unpacking. On success it reads the version file from the
        /// unpacked temp folder. Either way it unlocks the form, enables the update button only
        /// when rows exist, and resets _unpackSuccess for the next package.
        /// </summary>
        private void UpdatePackageLoaded(object sender, EventArgs e)
        {
            if (_unpackSuccess)
            {
                //Build updateFile list
                string versionInfo = Path.Combine(GlobalFile.AppPath, "temp\\CALLAROVersionInfo.txt");
                GetVersionInfoFromFile(versionInfo);
                versionInfo = null;
            }
            else
            {
                rtbOutput.AppendText(GlobalFile.Language.GetString("*frmUpdate_ErrorReadingPackageInfo"));
                rtbOutput.AppendText("\r\n");
            }

            btnUdateFromFile.Enabled = true;
            btnSelectAll.Enabled = true;
            btnInvertSelection.Enabled = true;
            btnUpdate.Enabled = (dgvVersionInfo.RowCount > 0);
            btnClose.Enabled = true;

            //Config Progressbar
            prgProgress.Style = ProgressBarStyle.Blocks;
            _PreventFormClosing = false;
            _unpackSuccess = false;
        }

        /// <summary>
        /// Runs on a background thread with the chosen path. It requires a non-empty string ending
        /// in exactly ".vup" (the comparison is case-sensitive) and unzip.exe in AppPath. It then
        /// empties temp and extracts the package into it, waiting until the extractor exits. Each
        /// failure is logged and leaves _unpackSuccess false, and OnUpdatePackageLoaded is called
        /// in every case.
        /// </summary>
        private void UnpackUpdatePackage(object param)
        {
            try
            {
                if (param is object && param is string)
                {
                    string packagePath = (string)param;
                    if (packagePath is object && string.Compare(packagePath, string.Empty) != 0)
                    {
                        if (string.Compare(Path.GetExtension(packagePath), ".vup") == 0)
                        {
                            string unzipPath = Path.Combine(GlobalFile.AppPath, "unzip.exe");

                            if (File.Exists(unzipPath))
                            {
                                string tempFolderPath = Path.Combine(GlobalFile.AppPath, "temp");

                                try
                                {
                                    // Deleting and recreating temp removes files left from an
                                    // earlier check, so only the package contents are present.
                                    // Errors are swallowed here and caught by the existence check
                                    // below.
                                    if (Directory.Exists(tempFolderPath))
                                        Directory.Delete(tempFolderPath, true);

                                    Directory.CreateDirectory(tempFolderPath);

                                }
                                catch (Exception ex)
                                {
                                }

                                if (Directory.Exists(tempFolderPath))
                                {
                                    var unzipProcess = new Process();
                                    unzipProcess.StartInfo.FileName = unzipPath;
                                    // The arguments quote the package path and pass -d with the
                                    // temp folder as the extraction target.
                                    unzipProcess.StartInfo.Arguments = "\"" + packagePath + "\" -d \"" + tempFolderPath + "\"";
                                    unzipProcess.StartInfo.UseShellExecute = true;
                                    unzipProcess.StartInfo.CreateNoWindow = true;
                                    unzipProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
                                    unzipProcess.StartInfo.RedirectStandardOutput = false;
                                    unzipProcess.Start();
                                    unzipProcess.WaitForExit();
                                    unzipProcess.Close();
                                    unzipProcess.Dispose();
                                    unzipProcess = null;
                                    // Set as soon as the extractor process has exited.
                                    _unpackSuccess = true;

                                    tempFolderPath = null;
                                }
                                else
                                {
                                    GlobalFile.WriteToErrorLog("UnpackUpdatePackage: target-directory not found!");
                                    _unpackSuccess = false;
                                }
                            }
                            else
                            {
                                GlobalFile.WriteToErrorLog("UnpackUpdatePackage: Unzip.exe missing!");
                                _unpackSuccess = false;
                            }

                            unzipPath = null;
                        }
                        else
                        {
                            GlobalFile.WriteToErrorLog("UnpackUpdatePackage: Invalid File-Type!");
                            _unpackSuccess = false;
                        }
                    }
                    else
                    {
                        GlobalFile.WriteToErrorLog("UnpackUpdatePackage: Invalid Path!");
                        _unpackSuccess = false;
                    }

                    packagePath = null;
                }
                else
                {
                    GlobalFile.WriteToErrorLog("UnpackUpdatePackage: target-directory not found!");
                    _unpackSuccess = false;
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog("UnpackUpdatePackage:\r\n" + ex.ToString());
                _unpackSuccess = false;
            }

            OnUpdatePackageLoaded();
        }

        /// <summary>
        /// Runs on the UI thread. It parses the version file with the same rules as getVersionInfo
        /// but adds rows directly. It then copies the change logs found next to the version file
        /// into the ChangeLogs folder, overwriting older copies, and reports the count. A missing
        /// version file or any exception is reported in the output box.
        /// </summary>
        private void GetVersionInfoFromFile(string path)
        {
            try
            {
                if (File.Exists(path))
                {
                    StreamReader reader = new StreamReader(path);
                    while (reader.Peek() != -1)
                    {
                        string line = reader.ReadLine();
                        if (!(line.StartsWith("##") | string.Equals(line.TrimEnd(), string.Empty)))
                        {
                            // 1.update_callaro/LanneTec.exe#11.0.0.0#192672577CA24F436C7EC760A963C666
                            string[] info = line.Split(new[] { '#' });

                            //check if file exists
                            string currentVersion = GetFileVersionInfo(GlobalFile.AppPath + info[0], "v");
                            var onlineVersion = info[1];

                            if ((currentVersion == null) || string.Equals(currentVersion, string.Empty))
                            {
                                currentVersion = "1.0.0.0";
                            }

                            //compare file versions
                            bool compareResult;

                            if (string.Equals(Path.GetExtension(info[0]).ToLower(), ".exe") || string.Equals(Path.GetExtension(info[0]).ToLower(), ".dll"))
                                compareResult = CompareExeDLL(currentVersion, onlineVersion);
                            else
                                compareResult = CompareTextFile(currentVersion, onlineVersion);

                            if (compareResult == true)
                            {
                                var filename = info[0].Substring(info[0].LastIndexOf(@"\") + 1);
                                var finalPath = Path.Combine(GlobalFile.AppPath, info[0]);
                                dgvVersionInfo.Rows.Add();
                                dgvVersionInfo.Rows[dgvVersionInfo.RowCount - 1].HeaderCell.Value = filename;
                                dgvVersionInfo[0, dgvVersionInfo.RowCount - 1].Value = currentVersion;
                                dgvVersionInfo[1, dgvVersionInfo.RowCount - 1].Value = onlineVersion;
                                dgvVersionInfo[2, dgvVersionInfo.RowCount - 1].Value = true;
                                filePaths.Add(finalPath);
                                // The checksum from the third field goes into the UpdateFile. The
                                // expected file location is the unpacked copy in temp.
                                updateFiles.Add(new UpdateFile(finalPath, filename, Path.Combine(GlobalFile.AppPath, "temp\\" + filename), info[2]));
                            }
                        }
                    }
                    reader.Close();
                    reader.Dispose();
                    reader = null;

                    // Change logs are looked for in the folder that holds the version file, which
                    // here is the unpacked temp folder.
                    string changelogFolder = Path.GetDirectoryName(path);

                    //Change Log Dateien kopieren
                    if (!Directory.Exists(Path.Combine(GlobalFile.AppPath, "ChangeLogs")))
                    {
                        try
                        {
                            Directory.CreateDirectory(Path.Combine(GlobalFile.AppPath, "ChangeLogs"));
                        }
                        catch (Exception ex)
                        {
                            GlobalFile.WriteToErrorLog(ex.ToString());
                        }
                    }

                    if (Directory.Exists(Path.Combine(GlobalFile.AppPath, "ChangeLogs")))
                    {
                        foreach (UpdateFile uf in updateFiles)
                        {
                            string SourceDE = Path.Combine(changelogFolder, uf.FileName + "_de.txt");
                            string SourceEN = Path.Combine(changelogFolder, uf.FileName + "_en.txt");
                            string DestDE = Path.Combine(GlobalFile.AppPath, "ChangeLogs\\" + uf.FileName + "_de.txt");
                            string DestEN = Path.Combine(GlobalFile.AppPath, "ChangeLogs\\" + uf.FileName + "_en.txt");

                            if (File.Exists(SourceDE))
                            {
                                try
                                {
                                    File.Copy(SourceDE, DestDE, true);
                                }
                                catch (Exception ex)
                                {
                                    GlobalFile.WriteToErrorLog(ex.ToString());
                                }
                            }
                            if (File.Exists(SourceEN))
                            {
                                try
                                {
                                    File.Copy(SourceEN, DestEN, true);
                                }
                                catch (Exception ex)
                                {
                                    GlobalFile.WriteToErrorLog(ex.ToString());
                                }
                            }
                        }
                    }

                    changelogFolder = null;

                    // Reports fileCount, the tick count kept by CellValueChanged, and enables the
                    // update button when it is positive.
                    if (fileCount > 0)
                    {
                        btnUpdate.Enabled = true;
                        rtbOutput.AppendText(fileCount + " " + GlobalFile.Language.GetString("*updatesAvailable"));
                    }
                    else
                        rtbOutput.AppendText(GlobalFile.Language.GetString("*allUpToDate"));
                }
                else
                    rtbOutput.AppendText(GlobalFile.Language.GetString("*NoVersionInfoFile"));
            }
            catch (Exception ex)
            {
                // The exception text goes into the output box as well as the error log.
                rtbOutput.AppendText("\r\n" + ex.ToString());
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }


    }
}
