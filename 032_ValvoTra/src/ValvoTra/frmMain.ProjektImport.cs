/*
 * Imports a project from a zip archive. The user picks the archive and a target folder, an
 * external unzip.exe extracts the archive there, and the extracted VisTemp folder is checked for
 * exactly one .Prj file and a matching project folder. Its entries are then moved or copied into
 * the target. Report and notification-archive files go to their own destinations behind overwrite
 * prompts, function-block files are merged into the application's FB folder, and bitmap symbols
 * and pictures are converted to PNG. Progress goes to a frmProgress window while the main window
 * is disabled. Finally the current project is saved or discarded, the imported project is loaded,
 * added to the recent list and its pictures opened, and the temporary folder is removed.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Data;
using System.Windows.Forms;
using System.Linq;
using ValvoTra.My;

using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra {
     public partial class frmMain : Form {

        /// <summary>
        /// Runs the whole import on the UI thread, and each nested dialog (project exists,
        /// overwrite, save) blocks it until answered. Many failures inside are only written to the
        /// progress window or the error log, and the import carries on. Anything not caught locally
        /// ends in the outer catch, which logs it and enables the main window again.
        /// </summary>
        private void ImportProject()
        {
            bool skippedFiles = false;
            try
            {
                // Declared here but created only after the target folder has been chosen. The
                // steps before that point never write to it.
                frmProgress frmProgress1 = null;
                OpenFileDialog dlgImport = new OpenFileDialog();
                {
                    var withBlock1 = dlgImport;
                    withBlock1.Title = GlobalFile.Language.GetString("*importProjectTitle");
                    // Only zip archives are offered in the file picker.
                    withBlock1.Filter = "*.zip|*.zip";
                    // The picker starts in the folder of the last imported archive, which is kept
                    // in GlobalFile.importPath.
                    withBlock1.InitialDirectory = GlobalFile.importPath;
                }
                if (dlgImport.ShowDialog() == DialogResult.OK)
                {
                    // The archive's folder is stored for the next import before updatePaths
                    // derives the other paths from the global settings.
                    GlobalFile.importPath = Path.GetDirectoryName(dlgImport.FileName);
                    GlobalFile.updatePaths();
                    try
                    {
                        // A leftover VisTemp folder under the current import target is removed
                        // before a new target is chosen. A failure here is only logged, so the
                        // import continues.
                        string TempPath = Path.Combine(GlobalFile.importToPath, "VisTemp");
                        if (Directory.Exists(TempPath))
                        {
                            Directory.Delete(TempPath, true);
                        }
                    }
                    catch (Exception ex)
                    {
                        GlobalFile.WriteToErrorLog(ex.ToString());
                    }
                    // In import mode the project dialog supplies the target folder through
                    // FilePath. Any result other than OK ends the import without touching the
                    // disk.
                    frmProjektDialog frmNewProjekt = new frmProjektDialog(DialogMode.ImportProject);
                    if (frmNewProjekt.ShowDialog() == DialogResult.OK)
                    {
                        GlobalFile.importToPath = frmNewProjekt.FilePath;
                        try
                        {
                            // A trailing backslash is removed before updatePaths and the unzip
                            // call, and a separator is added back after extraction, where paths
                            // are built by plain concatenation. For example, D:\Projects\ becomes
                            // D:\Projects here and D:\Projects\ again later. An exception here is
                            // ignored.
                            if (GlobalFile.importToPath.EndsWith("\\"))
                            {
                                GlobalFile.importToPath = GlobalFile.importToPath.Remove(GlobalFile.importToPath.Length - 1, 1);
                            }
                        }
                        catch (Exception ex)
                        {
                        }
                        GlobalFile.updatePaths();
                        Process unzip = new Process();
                        // unzip.exe is expected in the application folder. A separator is inserted
                        // only when AppPath does not already end with one.
                        string path = GlobalFile.AppPath;
                        if (path.EndsWith(Path.DirectorySeparatorChar.ToString()))
                        {
                            path = path + "unzip.exe";
                        }
                        else
                        {
                            path = path + "\\unzip.exe";
                        }

                        // The progress text puts the source archive and the target folder on two
                        // lines, each after its localised label.
                        string importTo = GlobalFile.Language.GetString("*frmProgress_src") + " " + dlgImport.FileName + "\r\n" + GlobalFile.Language.GetString("*frmProgress_tar") + " " + GlobalFile.importToPath;
                        frmProgress1 = new frmProgress(ProgressType.Import, importTo, false);
                        // The main window stays disabled while the import runs. Each return path
                        // below sets it back to enabled, as does the outer catch.
                        GlobalFile.frmMain0.Enabled = false;
                        frmProgress1.Show();

                        // The unzip tool runs hidden, without a console and with its standard
                        // output redirected, so its lines can appear in the progress window.
                        unzip.StartInfo.FileName = path;
                        // The arguments are the quoted archive path, then -d and the quoted target
                        // folder, so paths containing spaces stay intact.
                        unzip.StartInfo.Arguments = "\"" + dlgImport.FileName + "\" -d \"" + GlobalFile.importToPath + "\"";
                        unzip.StartInfo.UseShellExecute = false;
                        unzip.StartInfo.CreateNoWindow = true;
                        unzip.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
                        unzip.StartInfo.RedirectStandardOutput = true;

                        unzip.Start();
                        // Output is read one line at a time until the process has exited, and each
                        // line goes to the progress window as it arrives.
                        while (!(unzip.HasExited == true))
                            frmProgress1.setOutput(unzip.StandardOutput.ReadLine());
                        // The exit code is not read. A failed extraction shows up only through the
                        // checks on the VisTemp folder below.
                        unzip.Close();

                        // From here on importToPath always ends with a separator, which the string
                        // concatenations below depend on.
                        if (!GlobalFile.importToPath.EndsWith(Path.DirectorySeparatorChar.ToString()))
                        {
                            GlobalFile.importToPath = GlobalFile.importToPath + Path.DirectorySeparatorChar;
                        }
                        // The archive must contain a top-level VisTemp folder, and all the steps
                        // below work inside that extracted folder.
                        DirectoryInfo importTempDir = new DirectoryInfo(GlobalFile.importToPath + "VisTemp");

                        // Without VisTemp the import stops: an error is shown, the user must press
                        // the progress window's button, and the main window is enabled again.
                        if (!importTempDir.Exists)
                        {
                            frmProgress1.setOutput(GlobalFile.Language.GetString("*VisZipError"));
                            frmProgress1.activateButtons(true);
                            frmProgress1.WaitForButtonPressed();
                            GlobalFile.frmMain0.Enabled = true;
                            return;
                        }
                        else
                        {
                            // Exactly one .Prj file must lie directly in VisTemp. Zero or several
                            // end the import after a message, and the extracted folder is deleted.
                            FileInfo[] DirInfoProject = importTempDir.GetFiles("*.Prj");
                            if (DirInfoProject.Length < 1)
                            {
                                frmProgress1.setOutput(GlobalFile.Language.GetString("*VisZipError_NoProjectFile"));
                                frmProgress1.activateButtons(true);
                                frmProgress1.WaitForButtonPressed();
                                importTempDir.Delete(true);
                                GlobalFile.frmMain0.Enabled = true;
                                return;
                            }
                            else if (DirInfoProject.Length > 1)
                            {
                                frmProgress1.setOutput(GlobalFile.Language.GetString("*VisZipError_ToManyProjectFiles"));
                                frmProgress1.activateButtons(true);
                                frmProgress1.WaitForButtonPressed();
                                importTempDir.Delete(true);
                                GlobalFile.frmMain0.Enabled = true;
                                return;
                            }

                            FileInfo ProjectFile = DirInfoProject[0];
                            // The project folder must be named like the project file minus its
                            // last four characters, so Anlage.Prj needs a folder Anlage. It must
                            // exist exactly once at the top of VisTemp.
                            DirectoryInfo[] projectDir = importTempDir.GetDirectories(ProjectFile.Name.Substring(0, ProjectFile.Name.Length - 4), SearchOption.TopDirectoryOnly);
                            if (projectDir.Length != 1)
                            {
                                frmProgress1.setOutput(GlobalFile.Language.GetString("*VisZipError_NoProjectDir"));
                                frmProgress1.activateButtons(true);
                                frmProgress1.WaitForButtonPressed();
                                importTempDir.Delete(true);
                                GlobalFile.frmMain0.Enabled = true;
                                return;
                            }

                            // If a project file with the same name already exists in the target
                            // folder, the user is asked how to proceed. Otherwise the import goes
                            // straight on.
                            if (File.Exists(Path.Combine(GlobalFile.importToPath, DirInfoProject[0].Name)))
                            {
                                bool bError = false;
                                bool askAgain = true;
                                string newProjectPath = null;
                                frmPrjExists frmPrjEx = null;
                                // The prompt is shown again only when a newly chosen name is also
                                // taken in the target folder. Every other answer ends the loop
                                // after one pass.
                                while (askAgain)
                                {
                                    askAgain = false;
                                    // XXX in the message is replaced by the project file name, and
                                    // TopMost keeps the prompt above the progress window.
                                    frmPrjEx = new frmPrjExists(GlobalFile.Language.GetString("*prjExistsTitle"), GlobalFile.Language.GetString("*prjExists").Replace("XXX", DirInfoProject[0].Name), DirInfoProject[0].Name, true);
                                    {
                                        var withBlock2 = frmPrjEx;
                                        withBlock2.TopMost = true;
                                    }
                                    switch (frmPrjEx.ShowDialog())
                                    {
                                        // Cancel and No abort the import. The extracted folder is
                                        // deleted (a failure is only logged), and bError makes the
                                        // code after the loop enable the main window and close the
                                        // progress window.
                                        case DialogResult.Cancel:
                                        case DialogResult.No:
                                            {
                                                bError = true;
                                                try
                                                {
                                                    importTempDir.Delete(true);
                                                }
                                                catch (Exception ex)
                                                {
                                                    GlobalFile.WriteToErrorLog(ex.ToString());
                                                }

                                                break;
                                            }

                                        // Retry renames the project inside VisTemp before anything
                                        // is copied, so the project already in the target folder
                                        // is left as it is.
                                        case DialogResult.Retry:
                                            {
                                                try
                                                {
                                                    // The new name is placed inside VisTemp and gets a
                                                    // .Prj extension if the typed name lacks one,
                                                    // ignoring case. For example, NewPlant becomes
                                                    // VisTemp\NewPlant.Prj.
                                                    newProjectPath = Path.Combine(importTempDir.FullName, frmPrjEx.NewProjectName);
                                                    if (!newProjectPath.ToLower().EndsWith(".prj"))
                                                    {
                                                        newProjectPath = newProjectPath + ".Prj";
                                                    }

                                                    // The new name is accepted when it equals the
                                                    // current name ignoring case, or when no file of
                                                    // that name exists in the target folder. Otherwise
                                                    // the user is told and asked again.
                                                    if (string.Compare(DirInfoProject[0].FullName, newProjectPath, true) == 0 || !File.Exists(Path.Combine(GlobalFile.importToPath, Path.GetFileName(newProjectPath))))
                                                    {
                                                        if (string.Compare(DirInfoProject[0].FullName, newProjectPath, true) != 0)
                                                        {
                                                            // ProjectFile is switched to the renamed file, so
                                                            // all later steps use the new name.
                                                            // DirInfoProject[0] still carries the old path,
                                                            // which the folder rename below uses.
                                                            File.Move(DirInfoProject[0].FullName, newProjectPath);
                                                            ProjectFile = new FileInfo(newProjectPath);
                                                        }

                                                        // The project folder is renamed to match, for
                                                        // example VisTemp\Anlage to VisTemp\NewPlant. This
                                                        // is skipped when the names differ only in case or
                                                        // the old folder does not exist.
                                                        string oldProjectDir = Path.Combine(importTempDir.FullName, Path.GetFileNameWithoutExtension(DirInfoProject[0].FullName));
                                                        string newProjectDir = Path.Combine(importTempDir.FullName, Path.GetFileNameWithoutExtension(newProjectPath));
                                                        if (string.Compare(oldProjectDir, newProjectDir, true) != 0 && Directory.Exists(oldProjectDir))
                                                        {
                                                            Directory.Move(oldProjectDir, newProjectDir);
                                                        }
                                                    }
                                                    else
                                                    {
                                                        // The progress window gives up TopMost so that the
                                                        // message box is not hidden behind it.
                                                        frmProgress1.TopMost = false;
                                                        Interaction.MsgBox(GlobalFile.Language.GetString("*prjExists_OverwriteExists").Replace("XXX", Path.GetFileNameWithoutExtension(newProjectPath)), MsgBoxStyle.Information, null);
                                                        // This dialog is disposed here because the next pass
                                                        // of the loop creates a new one.
                                                        frmPrjEx.Dispose();
                                                        frmPrjEx = null;
                                                        askAgain = true;
                                                    }
                                                }
                                                catch (Exception ex)
                                                {
                                                    // Any failure while renaming counts as an abort: the
                                                    // exception is logged and shown, and the import
                                                    // stops after the loop.
                                                    bError = true;
                                                    GlobalFile.WriteToErrorLog(ex.ToString());
                                                    Interaction.MsgBox(ex.ToString());
                                                }

                                                break;
                                            }

                                        // Yes keeps the name and imports over the existing
                                        // project. The DotNet folder inside VisTemp and the one in
                                        // the target folder are first passed to CheckUserFiles.
                                        case DialogResult.Yes:
                                            {
                                                // For project Anlage this gives Anlage\DotNet, which
                                                // is combined with VisTemp for the source and with
                                                // the target folder for the destination.
                                                newProjectPath = Path.GetFileNameWithoutExtension(DirInfoProject[0].Name) + @"\DotNet";
                                                CheckUserFiles(Path.Combine(importTempDir.FullName, newProjectPath), Path.Combine(GlobalFile.importToPath, newProjectPath));
                                                break;
                                            }

                                        default:
                                            {
                                                break;
                                            }
                                    }
                                }
                                // Only the dialog shown last still exists at this point; earlier
                                // ones were disposed inside the loop.
                                frmPrjEx.Dispose();
                                frmPrjEx = null;
                                // After an abort the method returns before anything has been
                                // copied or moved into the target folder.
                                if (bError)
                                {
                                    GlobalFile.frmMain0.Enabled = true;
                                    GlobalFile.frmMain0.BringToFront();
                                    frmProgress1.Close();
                                    return;
                                }
                            }

                            // Set when a top-level VisSymbo folder is found. The symbol conversion
                            // further down runs only when it holds a path.
                            string SymbolPath = null;
                            bool oldProject = false;
                            foreach (FileSystemInfo fsInfo in importTempDir.GetFileSystemInfos())
                            {
                                {
                                    var withBlock3 = fsInfo;
                                    if (withBlock3.Name.ToLower().EndsWith(".prj"))
                                    {
                                        oldProject = Is_Old_LANNETEC_Project(withBlock3.FullName);
                                    }
                                }
                            }

                            // Each top-level entry of VisTemp first deletes a file or folder of
                            // the same name in the target folder, and is then routed. VisSymbo is
                            // only remembered, RDLC_Reports and Meldearchiv go to their own
                            // destinations, other folders are copied and other files are moved.
                            // Special folder names are matched without case.
                            foreach (FileSystemInfo fsInfo in importTempDir.GetFileSystemInfos())
                            {
                                {
                                    var withBlock4 = fsInfo;
                                    if (withBlock4 is DirectoryInfo)
                                    {
                                        // Errors while deleting the old folder are swallowed, and
                                        // the entry is still handled afterwards.
                                        DirectoryInfo DirInfo = new DirectoryInfo(GlobalFile.importToPath + withBlock4.Name);
                                        if (DirInfo != null && DirInfo.Exists)
                                        {
                                            try
                                            {
                                                GlobalFile.ChangeFileAttributes(DirInfo.FullName);
                                                DirInfo.Delete(true);
                                            }
                                            catch (Exception ex)
                                            {
                                            }
                                        }
                                    }
                                    else if (withBlock4 is FileInfo)
                                    {
                                        FileInfo FileInfo00 = new FileInfo(GlobalFile.importToPath + withBlock4.Name);
                                        if (FileInfo00 != null && FileInfo00.Exists)
                                        {
                                            try
                                            {
                                                // The attributes are set to Normal before deleting,
                                                // because deleting a read-only file throws.
                                                FileInfo00.Attributes = FileAttributes.Normal;
                                                FileInfo00.Delete();
                                            }
                                            catch (Exception ex)
                                            {
                                            }
                                        }
                                    }

                                    // These flags are declared inside the loop, so an
                                    // overwrite-all or skip-all answer applies only to the files
                                    // of the folder being processed.
                                    bool overwriteReports = false;
                                    bool skipReports = false;
                                    bool reportsError = false;
                                    // The VisSymbo folder is not copied as a whole. Its path is
                                    // kept for the PNG conversion into the project's
                                    // DotNet\VisSymbo folder, although its namesake in the target
                                    // folder was still deleted above.
                                    if (withBlock4 is DirectoryInfo && Operators.CompareString(withBlock4.Name.ToLower(), "vissymbo", false) == 0)
                                    {
                                        SymbolPath = withBlock4.FullName;
                                    }
                                    else if (withBlock4 is DirectoryInfo && Operators.CompareString(withBlock4.Name.ToLower(), "rdlc_reports", false) == 0)
                                    {
                                        string destInReports;
                                        // Report files go to RDLC_Reports in the application
                                        // folder, not into the target folder.
                                        destInReports = GlobalFile.AppPath + "RDLC_Reports\\";

                                        // The reports folder is created on demand. If that fails,
                                        // the reason goes to the progress window and every report
                                        // is skipped, because the existence check below then
                                        // fails.
                                        if (!Directory.Exists(destInReports))
                                        {
                                            frmProgress1.setOutput(GlobalFile.Language.GetString("*ErstelleReports"));
                                            try
                                            {
                                                Directory.CreateDirectory(destInReports);
                                            }
                                            catch (Exception ex)
                                            {
                                                // Comparing true with each is-test selects the first
                                                // matching type. DirectoryNotFoundException is
                                                // tested before IOException because it derives from
                                                // it. The general reports message is written
                                                // whichever branch matched.
                                                bool fehler2 = true;
                                                if (fehler2 == (ex is DirectoryNotFoundException))
                                                {
                                                    frmProgress1.setOutput(GlobalFile.Language.GetString("*DirectoryNotFoundEX"));
                                                }
                                                else if (fehler2 == (ex is IOException))
                                                {
                                                    frmProgress1.setOutput(GlobalFile.Language.GetString("*IOEx"));
                                                }
                                                else if (fehler2 == (ex is UnauthorizedAccessException))
                                                {
                                                    frmProgress1.setOutput(GlobalFile.Language.GetString("*UnauthorizedAccessEx"));
                                                }
                                                frmProgress1.setOutput(GlobalFile.Language.GetString("*ReportsImportEx"));
                                            }
                                        }
                                        if (Directory.Exists(destInReports))
                                        {
                                            foreach (FileInfo fInfoReport in ((DirectoryInfo)withBlock4).GetFiles())
                                            {
                                                FileInfo fInfoReportTmp = fInfoReport;
                                                // The overwrite prompt appears only for a file that
                                                // already exists, and only while no overwrite-all or
                                                // skip-all answer has been given for this folder.
                                                if (File.Exists(destInReports + fInfoReport.Name) && !overwriteReports && !skipReports)
                                                {
                                                    // TopMost is turned off while the prompt is open,
                                                    // then on again, so the prompt is not hidden behind
                                                    // the progress window.
                                                    frmProgress1.TopMost = false;
                                                    frmOverwriteDialog frmUO = new frmOverwriteDialog(fInfoReport.Name, GlobalFile.Language.GetString("*OverwriteReportsFile").Replace("XXX", fInfoReport.Name));
                                                    DialogResult result = frmUO.ShowDialog();
                                                    frmUO.Dispose();
                                                    frmUO = null;
                                                    frmProgress1.TopMost = true;
                                                    switch (result)
                                                    {
                                                        // Ignore means overwrite all: this file is replaced,
                                                        // and every further existing file in the folder is
                                                        // replaced without asking.
                                                        case DialogResult.Ignore:
                                                            {
                                                                overwriteReports = true;
                                                                // The old file is deleted first and any error is
                                                                // ignored. CopyTo with overwrite set then replaces
                                                                // the file in any case.
                                                                try
                                                                {
                                                                    if (File.Exists(destInReports + fInfoReport.Name))
                                                                        File.Delete(destInReports + fInfoReport.Name);
                                                                }
                                                                catch (Exception ex)
                                                                {

                                                                }
                                                                fInfoReportTmp.CopyTo((destInReports + fInfoReport.Name), true);
                                                                frmProgress1.setOutput(GlobalFile.Language.GetString("*OverwritingReportsFile") + " " + fInfoReport.Name);
                                                                break;
                                                            }

                                                        // Yes replaces only this file, so the next existing
                                                        // file asks again.
                                                        case DialogResult.Yes:
                                                            {
                                                                try
                                                                {
                                                                    if (File.Exists(destInReports + fInfoReport.Name))
                                                                        File.Delete(destInReports + fInfoReport.Name);
                                                                }
                                                                catch (Exception ex)
                                                                {
                                                                }
                                                                fInfoReportTmp.CopyTo((destInReports + fInfoReport.Name), true);
                                                                frmProgress1.setOutput(GlobalFile.Language.GetString("*OverwritingReportsFile") + " " + fInfoReport.Name);
                                                                break;
                                                            }

                                                        // No skips only this file, so the next existing file
                                                        // asks again.
                                                        case DialogResult.No:
                                                            {
                                                                frmProgress1.setOutput(GlobalFile.Language.GetString("*skippingReportsFile") + " " + fInfoReport.Name);
                                                                break;
                                                            }

                                                        // Any other answer, such as closing the dialog,
                                                        // skips this file and every further existing file in
                                                        // the folder without asking.
                                                        default:
                                                            {
                                                                skipReports = true;
                                                                frmProgress1.setOutput(GlobalFile.Language.GetString("*skippingReportsFile") + " " + fInfoReport.Name);
                                                                break;
                                                            }
                                                    }
                                                }
                                                else if (File.Exists(destInReports + fInfoReport.Name) && overwriteReports)
                                                {
                                                    try
                                                    {
                                                        if (File.Exists(destInReports + fInfoReport.Name))
                                                            File.Delete(destInReports + fInfoReport.Name);
                                                    }
                                                    catch (Exception ex)
                                                    {
                                                    }
                                                    fInfoReportTmp.CopyTo((destInReports + fInfoReport.Name), true);
                                                    frmProgress1.setOutput(GlobalFile.Language.GetString("*OverwritingReportsFile") + " " + fInfoReport.Name);
                                                }
                                                else if (File.Exists(destInReports + "\\" + fInfoReport.Name) && skipReports)
                                                {
                                                    frmProgress1.setOutput(GlobalFile.Language.GetString("*skippingReportsFile") + " " + fInfoReport.Name);
                                                }
                                                else
                                                {
                                                    fInfoReportTmp.CopyTo((destInReports + "\\" + fInfoReport.Name), true);
                                                    frmProgress1.setOutput(GlobalFile.Language.GetString("*CopyingReportsFile") + " " + fInfoReport.Name);
                                                }
                                            }
                                        }
                                    }
                                    else if (withBlock4 is DirectoryInfo && Operators.CompareString(withBlock4.Name.ToLower(), "meldearchiv", false) == 0)
                                    {
                                        // The destination of the notification archive is taken
                                        // from the project file. The whole file is read into a
                                        // buffer, and 60 bytes from offset 1113 are decoded with
                                        // the system default encoding and trimmed to give a folder
                                        // path.
                                        FileStream fStream = new FileStream(ProjectFile.FullName, FileMode.Open, FileAccess.Read);
                                        byte[] Buffer = new byte[(int)(fStream.Length - 1) + 1];
                                        if (fStream.Length > 1172)
                                        {
                                            fStream.Read(Buffer, 0, Buffer.Length);
                                        }
                                        fStream.Close();
                                        fStream.Dispose();
                                        fStream = null;
                                        // The archive is handled only when the project file is
                                        // longer than 1173 bytes. For shorter files it is skipped
                                        // without a message.
                                        if (Buffer.Length > 1173)
                                        {
                                            string strDestDir = System.Text.Encoding.Default.GetString(Buffer, 1113, 60).TrimEnd();
                                            // A missing destination folder is created. Failures
                                            // are reported the same way as for the reports folder,
                                            // and the archive files are then skipped.
                                            if (!Directory.Exists(strDestDir))
                                            {
                                                frmProgress1.setOutput(GlobalFile.Language.GetString("*ErstelleMeldearchiv"));
                                                try
                                                {
                                                    Directory.CreateDirectory(strDestDir);
                                                }
                                                catch (Exception ex)
                                                {
                                                    bool fehler = true;
                                                    if (fehler == (ex is DirectoryNotFoundException))
                                                    {
                                                        frmProgress1.setOutput(GlobalFile.Language.GetString("*DirectoryNotFoundEX"));
                                                    }
                                                    else if (fehler == (ex is IOException))
                                                    {
                                                        frmProgress1.setOutput(GlobalFile.Language.GetString("*IOEx"));
                                                    }
                                                    else if (fehler == (ex is UnauthorizedAccessException))
                                                    {
                                                        frmProgress1.setOutput(GlobalFile.Language.GetString("*UnauthorizedAccessEx"));
                                                    }
                                                    frmProgress1.setOutput(GlobalFile.Language.GetString("*MeldeArchivImportEx"));
                                                }
                                            }
                                            if (Directory.Exists(strDestDir))
                                            {
                                                // A trailing backslash is added because file names
                                                // are appended by concatenation.
                                                if (!strDestDir.EndsWith("\\"))
                                                    strDestDir += "\\";
                                                // As with the reports, these flags hold for this
                                                // folder only. The prompt follows the same rules:
                                                // Ignore replaces all, Yes replaces one, No skips
                                                // one, and any other answer skips all remaining
                                                // existing files.
                                                bool overwriteNotifications = false;
                                                bool skipNotifications = false;

                                                foreach (FileInfo fInfoReport in ((DirectoryInfo)withBlock4).GetFiles())
                                                {
                                                    FileInfo fInfoReportTmp = fInfoReport;
                                                    if (File.Exists(strDestDir + fInfoReport.Name) && !overwriteNotifications && !skipNotifications)
                                                    {
                                                        frmProgress1.TopMost = false;
                                                        frmOverwriteDialog frmUO = new frmOverwriteDialog(fInfoReport.Name, GlobalFile.Language.GetString("*OverwriteNotificationFile").Replace("XXX", fInfoReport.Name));
                                                        DialogResult result = frmUO.ShowDialog();
                                                        frmUO.Dispose();
                                                        frmUO = null;
                                                        frmProgress1.TopMost = true;
                                                        switch (result)
                                                        {
                                                            case DialogResult.Ignore:
                                                                {
                                                                    overwriteNotifications = true;
                                                                    try
                                                                    {
                                                                        if (File.Exists(strDestDir + fInfoReport.Name))
                                                                            File.Delete(strDestDir + fInfoReport.Name);
                                                                    }
                                                                    catch (Exception ex)
                                                                    {
                                                                    }
                                                                    fInfoReportTmp.CopyTo((strDestDir + fInfoReport.Name), true);
                                                                    frmProgress1.setOutput(GlobalFile.Language.GetString("*OverwritingNotificationFile") + " " + fInfoReport.Name);
                                                                    break;
                                                                }

                                                            case DialogResult.Yes:
                                                                {
                                                                    try
                                                                    {
                                                                        if (File.Exists(strDestDir + fInfoReport.Name))
                                                                            File.Delete(strDestDir + fInfoReport.Name);
                                                                    }
                                                                    catch (Exception ex)
                                                                    {
                                                                    }
                                                                    fInfoReportTmp.CopyTo((strDestDir + fInfoReport.Name), true);
                                                                    frmProgress1.setOutput(GlobalFile.Language.GetString("*OverwritingNotificationFile") + " " + fInfoReport.Name);
                                                                    break;
                                                                }

                                                            case DialogResult.No:
                                                                {
                                                                    frmProgress1.setOutput(GlobalFile.Language.GetString("*skippingNotificationFile") + " " + fInfoReport.Name);
                                                                    break;
                                                                }

                                                            default:
                                                                {
                                                                    skipNotifications = true;
                                                                    frmProgress1.setOutput(GlobalFile.Language.GetString("*skippingNotificationFile") + " " + fInfoReport.Name);
                                                                    break;
                                                                }
                                                        }
                                                    }
                                                    else if (File.Exists(strDestDir + fInfoReport.Name) && overwriteNotifications)
                                                    {
                                                        try
                                                        {
                                                            if (File.Exists(strDestDir + fInfoReport.Name))
                                                                File.Delete(strDestDir + fInfoReport.Name);
                                                        }
                                                        catch (Exception ex)
                                                        {
                                                        }
                                                        fInfoReportTmp.CopyTo((strDestDir + fInfoReport.Name), true);
                                                        frmProgress1.setOutput(GlobalFile.Language.GetString("*OverwritingNotificationFile") + " " + fInfoReport.Name);
                                                    }
                                                    else if (File.Exists(strDestDir + fInfoReport.Name) && skipNotifications)
                                                    {
                                                        frmProgress1.setOutput(GlobalFile.Language.GetString("*skippingNotificationFile") + " " + fInfoReport.Name);
                                                    }
                                                    else
                                                    {
                                                        fInfoReportTmp.CopyTo((strDestDir + fInfoReport.Name), true);
                                                        frmProgress1.setOutput(GlobalFile.Language.GetString("*CopyingNotificationFile") + " " + fInfoReport.Name);
                                                    }
                                                }
                                            }
                                        }
                                    }
                                    else if (withBlock4 is DirectoryInfo)
                                    {
                                        // Every other folder is copied into the target folder
                                        // under the same name, after its old copy was deleted
                                        // above.
                                        frmProgress1.setOutput(GlobalFile.Language.GetString("*copyDirectory") + " " + withBlock4.Name);
                                        GlobalFile.copyDir(withBlock4.FullName, Path.Combine(GlobalFile.importToPath, withBlock4.Name));
                                    }
                                    else if (withBlock4 is FileInfo)
                                    {
                                        // Other top-level files, the .Prj file among them, are
                                        // moved out of VisTemp rather than copied.
                                        frmProgress1.setOutput(GlobalFile.Language.GetString("*copyFile") + " " + withBlock4.Name);
                                        ((FileInfo)withBlock4).MoveTo(Path.Combine(GlobalFile.importToPath, withBlock4.Name));
                                    }
                                }
                            }

                            // Function-block files from the project's DotNet\FB folder are merged
                            // into the application's FB folder. Nothing happens unless both
                            // folders exist.
                            string tmpFBDotNet = Path.Combine(GlobalFile.importToPath, Path.GetFileNameWithoutExtension(ProjectFile.Name) + @"\DotNet\FB");
                            string tmpFBAppPath = Path.Combine(GlobalFile.AppPath, "FB");
                            if (Directory.Exists(tmpFBDotNet) && tmpFBAppPath != null && Directory.Exists(tmpFBAppPath))
                            {

                                if (Directory.Exists(tmpFBDotNet))
                                {
                                    // The CRC table is built once here and reused for every file
                                    // compared below.
                                    var tableCRC32 = default(int[]);
                                    if (tableCRC32 == null)
                                    {
                                        tableCRC32 = GlobalFile.CreateCRC32Table();
                                    }
                                    // Only files directly in the FB folder are taken; subfolders
                                    // are not visited.
                                    var fileNames = Directory.GetFiles(tmpFBDotNet);
                                    foreach (var strInFile in fileNames)
                                    {
                                        // check if file exist in \\FB dir and compare with incoming
                                        var strOutFile = Path.Combine(tmpFBAppPath, Path.GetFileName(strInFile));
                                        // A file missing from the application folder is always
                                        // copied. An existing one is replaced only when its
                                        // content differs and the incoming file is newer by
                                        // version or by date.
                                        if (strOutFile != null && File.Exists(strOutFile))
                                        {
                                            var crcInFile = GlobalFile.GetCRC32(strInFile, tableCRC32);
                                            var crcOutFile = GlobalFile.GetCRC32(strOutFile, tableCRC32);
                                            if (crcInFile.Length < 8)
                                                crcInFile = "0" + crcInFile;
                                            if (crcOutFile.Length < 8)
                                                crcOutFile = "0" + crcOutFile;
                                            var isFileEqual = false;
                                            // Matching checksums, compared as text without case,
                                            // mean the files are equal and the file is skipped.
                                            isFileEqual = string.Compare(crcInFile, crcOutFile, System.StringComparison.CurrentCultureIgnoreCase) == 0;
                                            crcInFile = null;
                                            crcOutFile = null;
                                            if (isFileEqual)
                                                continue;
                                            // Versions are packed into one number as major*10000 +
                                            // minor*100 + private part, leaving out the build
                                            // part. For example, 2.3.x.5 gives 20305, which beats
                                            // 2.2.x.99 at 20299.
                                            var v1 = FileVersionInfo.GetVersionInfo(strInFile);
                                            var vIn = v1.FileMajorPart * 10000;
                                            vIn = vIn + v1.FileMinorPart * 100;
                                            vIn = vIn + v1.FilePrivatePart;
                                            var v2 = FileVersionInfo.GetVersionInfo(strOutFile);
                                            var vOut = v2.FileMajorPart * 10000;
                                            vOut = vOut + v2.FileMinorPart * 100;
                                            vOut = vOut + v2.FilePrivatePart;
                                            // check version
                                            if (vIn > vOut)
                                                File.Copy(strInFile, strOutFile, true);
                                            // With equal version numbers, the incoming file wins
                                            // only if its last write time is later. After a copy
                                            // for a higher version the versions differ, so the
                                            // file is not copied twice.
                                            var fileDateTimeIn = File.GetLastWriteTime(strInFile);
                                            var fileDateTimeOut = File.GetLastWriteTime(strOutFile);
                                            if (vIn == vOut && DateTime.Compare(fileDateTimeIn, fileDateTimeOut) > 0)
                                                File.Copy(strInFile, strOutFile, true);
                                        }
                                        else
                                        {
                                            File.Copy(strInFile, strOutFile, true);
                                        }
                                    }
                                    tableCRC32 = null;
                                }
                            }
                            // Symbols end up in the imported project's DotNet\VisSymbo folder, in
                            // one subfolder for each subfolder of the archive's VisSymbo.
                            string destDotNet = Path.Combine(GlobalFile.importToPath, Path.GetFileNameWithoutExtension(ProjectFile.Name) + @"\DotNet\VisSymbo");

                            // When that folder already exists, a source symbol is converted only
                            // if its PNG is missing and at least one rotated PNG (_90, _180 or
                            // _270) is already present in the destination.
                            if (Directory.Exists(destDotNet) && SymbolPath != null && Directory.Exists(SymbolPath))
                            {
                                if (Directory.Exists(destDotNet))
                                {
                                    foreach (string d in Directory.GetDirectories(SymbolPath))
                                    {
                                        DirectoryInfo di = new DirectoryInfo(d);
                                        string dest = Path.Combine(destDotNet, di.Name);
                                        try
                                        {
                                            Directory.CreateDirectory(dest);
                                        }
                                        catch (Exception ex)
                                        {
                                            GlobalFile.WriteToErrorLog(ex.ToString());
                                        }
                                        if (Directory.Exists(dest))
                                        {
                                            foreach (string f in Directory.GetFiles(d))
                                            {
                                                // Files whose name starts with w_, in any case, are
                                                // never converted.
                                                if (!Path.GetFileNameWithoutExtension(f).StartsWith("w_", System.StringComparison.InvariantCultureIgnoreCase))
                                                {
                                                    // The PNG keeps the source name, so pump.bmp becomes
                                                    // pump.png. An existing PNG is never converted over.
                                                    string fdest = Path.Combine(dest, Path.GetFileNameWithoutExtension(f) + ".png");
                                                    if (!File.Exists(fdest))
                                                    {
                                                        {
                                                            bool found = false;
                                                            if (File.Exists(Path.Combine(dest, Path.GetFileNameWithoutExtension(f) + "_90.png")))
                                                                found = true;
                                                            if (File.Exists(Path.Combine(dest, Path.GetFileNameWithoutExtension(f) + "_180.png")))
                                                                found = true;
                                                            if (File.Exists(Path.Combine(dest, Path.GetFileNameWithoutExtension(f) + "_270.png")))
                                                                found = true;
                                                            if (found)
                                                                frmSymbolManager.convertImage(f, fdest);
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                            else if (!Directory.Exists(destDotNet) && SymbolPath != null && Directory.Exists(SymbolPath))
                            {
                                // When DotNet\VisSymbo does not exist yet, it is created and each
                                // symbol subfolder is filled from the archive, again leaving out
                                // w_ files and symbols that already have a PNG.
                                Directory.CreateDirectory(destDotNet);
                                if (Directory.Exists(destDotNet))
                                {
                                    foreach (string d in Directory.GetDirectories(SymbolPath))
                                    {
                                        DirectoryInfo di = new DirectoryInfo(d);
                                        string dest = Path.Combine(destDotNet, di.Name);
                                        try
                                        {
                                            Directory.CreateDirectory(dest);
                                        }
                                        catch (Exception ex)
                                        {
                                            GlobalFile.WriteToErrorLog(ex.ToString());
                                        }
                                        if (Directory.Exists(dest))
                                        {
                                            foreach (string f in Directory.GetFiles(d))
                                            {
                                                if (!Path.GetFileNameWithoutExtension(f).StartsWith("w_", System.StringComparison.InvariantCultureIgnoreCase))
                                                {
                                                    string fdest = Path.Combine(dest, Path.GetFileNameWithoutExtension(f) + ".png");
                                                    if (!File.Exists(fdest))
                                                    {
                                                        {
                                                            bool found = true;
                                                            if (File.Exists(Path.Combine(dest, Path.GetFileNameWithoutExtension(f) + "_90.png")))
                                                                found = true;
                                                            if (File.Exists(Path.Combine(dest, Path.GetFileNameWithoutExtension(f) + "_180.png")))
                                                                found = true;
                                                            if (File.Exists(Path.Combine(dest, Path.GetFileNameWithoutExtension(f) + "_270.png")))
                                                                found = true;
                                                            if (found)
                                                                frmSymbolManager.convertImage(f, fdest);
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }
                            }

                            // Picture bitmaps named bild_*.bmp in the project folder are converted
                            // to PNG unless the PNG already exists. The bitmap is deleted in both
                            // cases, and a failed delete is ignored.
                            string destPic = Path.Combine(GlobalFile.importToPath, Path.GetFileNameWithoutExtension(ProjectFile.Name));
                            if (Directory.Exists(destPic))
                            {
                                foreach (string f in Directory.GetFiles(destPic))
                                {
                                    if (Path.GetFileName(f.ToLower()).StartsWith("bild_") && Operators.CompareString(Path.GetExtension(f).ToLower(), ".bmp", false) == 0)
                                    {
                                        string fdest = Path.Combine(destPic, Path.GetFileNameWithoutExtension(f) + ".png");
                                        if (File.Exists(fdest))
                                        {
                                        }
                                        else
                                        {
                                            frmSymbolManager.convertImage(f, fdest);
                                        }
                                        try
                                        {
                                            File.Delete(f);
                                        }
                                        catch (Exception ex)
                                        {
                                        }
                                    }
                                }
                            }

                            // A final pass over each symbol subfolder converts the remaining BMP
                            // and WMF files to PNG, leaving PNG and GIF files alone. A source file
                            // is deleted only once its PNG exists.
                            if (Directory.Exists(destDotNet))
                            {
                                foreach (string d in Directory.GetDirectories(destDotNet))
                                {
                                    DirectoryInfo di = new DirectoryInfo(d);
                                    string dest = Path.Combine(destDotNet, di.Name);
                                    if (Directory.Exists(dest))
                                    {
                                        foreach (string f in Directory.GetFiles(d))
                                        {
                                            if (Operators.CompareString(Path.GetExtension(f), ".png", true) == 0 | Operators.CompareString(Path.GetExtension(f), ".gif", true) == 0)
                                            {
                                                // ignore files
                                            }
                                            else if (Operators.CompareString(Path.GetExtension(f), ".bmp", true) == 0 | Operators.CompareString(Path.GetExtension(f), ".wmf", true) == 0)
                                            {
                                                string fdest = Path.Combine(dest, Path.GetFileNameWithoutExtension(f) + ".png");
                                                frmSymbolManager.convertImage(f, fdest);
                                                if (File.Exists(fdest))
                                                    File.Delete(f);
                                            }
                                        }
                                    }
                                }
                            }

                            try
                            {
                                // Failures here are ignored. The cleanup after the outer catch
                                // tries the same folder again.
                                importTempDir.Delete(true);
                            }
                            catch (Exception ex)
                            {
                            }
                            if (skippedFiles)
                            {
                                Interaction.MsgBox(GlobalFile.Language.GetString("*VisZipError_ErrorsOccurred"), MsgBoxStyle.Exclamation);
                            }
                            frmProgress1.setOutput("\r\n");
                            // The progress window reports the finished import and then waits for
                            // the user's button.
                            frmProgress1.setOutput(GlobalFile.Language.GetString("*frmProgress_prjImported"));
                            frmProgress1.Refresh();
                            frmProgress1.activateButtons(false);
                            frmProgress1.Timer1.Enabled = true;
                            frmProgress1.BringToFront();
                            bool import = false;
                            // Only a return value of 1 goes on to open the imported project. Any
                            // other value keeps the current project open, and the main window is
                            // just enabled again.
                            if (frmProgress1.WaitForButtonPressed() == 1)
                            {
                                // Unsaved changes of the current project are handled first. Yes
                                // saves. No discards them and deletes the project's tmpImg folder.
                                // Cancel leaves the current project open and returns, with the
                                // imported files already in place.
                                if (GlobalFile.ChangeFlag() && GlobalFile.glbProject.Path != null && Operators.CompareString(GlobalFile.glbProject.Path, string.Empty, false) != 0)

                                {
                                    var frmSDiag = new frmSaveDialog(GlobalFile.glbProject.Path, 0);
                                    frmSDiag.ShowDialog();
                                    DialogResult saveResult = frmSDiag.DialogResult;
                                    frmSDiag.Dispose();
                                    frmSDiag = null;

                                    switch (saveResult)
                                    {
                                        case DialogResult.Yes:
                                            {
                                                GlobalFile.SaveProject(ref GlobalFile.glbProject);
                                                break;
                                            }

                                        case DialogResult.No:
                                            {
                                                {
                                                    try
                                                    {
                                                        var directory = Path.Combine(GlobalFile.glbProject.Path, "tmpImg");
                                                        if (Directory.Exists(directory))
                                                        {
                                                            Directory.Delete(directory, true);
                                                        }
                                                    }
                                                    catch (Exception ex)
                                                    {
                                                        Interaction.MsgBox(ex.ToString());
                                                        GlobalFile.WriteToErrorLog(ex.ToString());
                                                    }

                                                    break;
                                                }
                                            }

                                        case DialogResult.Cancel:
                                            {
                                                GlobalFile.frmMain0.Enabled = true;
                                                GlobalFile.frmMain0.BringToFront();
                                                return;
                                            }
                                    }
                                }
                                // The main window is enabled only while the open pictures are
                                // closed, then disabled again during loading.
                                GlobalFile.frmMain0.Enabled = true;
                                closeOpenPictures();
                                GlobalFile.frmMain0.Enabled = false;

                                // For importToPath D:\Projects\ and file Anlage.Prj, this gives
                                // Projectname Anlage, Path D:\Projects\Anlage and Filename
                                // D:\Projects\Anlage.Prj.
                                GlobalFile.glbProject.Projectname = Path.GetFileNameWithoutExtension(ProjectFile.FullName);
                                GlobalFile.glbProject.Path = Path.Combine(Path.GetDirectoryName(GlobalFile.importToPath + ProjectFile.Name), GlobalFile.glbProject.Projectname);
                                GlobalFile.glbProject.Filename = GlobalFile.importToPath + ProjectFile.Name;

                                // A successful load sets import, which the picture list refresh
                                // below depends on.
                                if (GlobalFile.LoadProject(ref GlobalFile.glbProject))
                                {
                                    import = true;
                                    // The symbol cache is cleared before any picture of the
                                    // imported project is opened.
                                    GlobalFile.ClearSymbolFromCache();
                                    bool isInRecentList = false;

                                    // A project already in the recent list is moved to the top, so
                                    // recentProjects[0] becomes its entry with its saved open
                                    // pictures. A new project is added as a fresh entry.
                                    if (GlobalFile.recentProjects.Contains(GlobalFile.importToPath + ProjectFile.Name))
                                    {
                                        GlobalFile.recentProjects.MoveToTop(GlobalFile.importToPath + ProjectFile.Name);
                                        isInRecentList = true;
                                        int i;
                                        for (i = 0; i <= GlobalFile.recentProjects[0].openPictures.Count - 1; i++)
                                        {
                                            Load_Existing_Picture(GlobalFile.glbProject.Filename, GlobalFile.recentProjects[0].openPictures[i]);
                                        }
                                    }
                                    else
                                    {
                                        GlobalFile.recentProjects.add(new RecentProject(GlobalFile.glbProject.Filename, GlobalFile.glbProject.Path, GlobalFile.glbProject.Projectname));
                                    }

                                    RecentProjectList RPList = GlobalFile.recentProjects;
                                    // The recent-project submenu is rebuilt through a local copy
                                    // passed by ref, which is then stored back in the field.
                                    ToolStripMenuItem _x = ProjectGenerellToolStripMenuItem;
                                    RPList.UpdateListInMenu(ref _x);
                                    ProjectGenerellToolStripMenuItem = _x;
                                    foreach (ToolStripItem itemTemp in ProjectGenerellToolStripMenuItem.DropDownItems)
                                    {
                                        if (itemTemp is ToolStripMenuItem)
                                        {
                                            ToolStripMenuItem tItem = (ToolStripMenuItem)itemTemp;
                                            // Entries whose text starts with a digit are the
                                            // recent projects. Removing the handler before adding
                                            // it keeps exactly one click handler on each of them.
                                            if (char.IsNumber(tItem.Text[0]))
                                            {
                                                tItem.Click -= loadRecentProject;
                                                tItem.Click += loadRecentProject;
                                            }
                                        }
                                    }
                                    // A project known from the recent list opens its saved
                                    // pictures. A new one opens its start picture.
                                    if (isInRecentList)
                                    {
                                        foreach (int i in GlobalFile.recentProjects[0].openPictures)
                                        {
                                            Load_Existing_Picture(GlobalFile.glbProject.Filename, i);
                                        }
                                    }
                                    else
                                    {
                                        Load_Existing_Picture(GlobalFile.glbProject.Filename, GlobalFile.glbProject.Startbild);
                                    }
                                }
                                else
                                {
                                    // If loading fails, only a message is shown. The previous
                                    // pictures stay closed, and the main window is enabled below.
                                    Interaction.MsgBox(GlobalFile.Language.GetString("*ErrorLoadingProjectFile"));
                                }
                            }

                            // Reached on every path that did not return early, whether or not the
                            // imported project was opened.
                            GlobalFile.frmMain0.Enabled = true;
                            GlobalFile.frmMain0.BringToFront();
                            if (import && GlobalFile.frmPictureListe0 != null)
                            {

                                GlobalFile.frmPictureListe0.AddProjekt2List();
                                if (GlobalFile.frmPictureListe0.Visible)
                                {
                                    GlobalFile.frmPictureListe0.Activate();
                                }
                            }

                            // The project tree is refilled and activated even when no project was
                            // loaded.
                            if (GlobalFile.frm_ProjectTreeview0 != null)
                            {
                                GlobalFile.frm_ProjectTreeview0.VonAussenFüllen("");
                                GlobalFile.frm_ProjectTreeview0.Activate();
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Any exception not handled above shows its full text, is logged, and enables the
                // main window again.
                Interaction.MsgBox(ex.ToString());
                GlobalFile.WriteToErrorLog(ex.ToString());
                GlobalFile.frmMain0.Enabled = true;
                GlobalFile.frmMain0.BringToFront();
            }
            // The VisTemp folder under the current target is removed once more after a normal end
            // or a caught exception. The early returns above leave the method before this point.
            try
            {
                string TempPath = Path.Combine(GlobalFile.importToPath, "VisTemp");
                if (Directory.Exists(TempPath))
                {
                    GlobalFile.ChangeFileAttributes(TempPath);
                    Directory.Delete(TempPath, true);
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }
    }
}
