/*
 * Opens numbered picture windows of a project inside the dock panel, exports projects as zip
 * archives, deletes projects and settles user-file conflicts between two folders, all on shared
 * GlobalFile state such as glbProject, exportPath and the main form frmMain0. Loading a picture
 * first reuses an open FrmBild; otherwise it checks a field count limit, finds a background image
 * file and fills a new window with the project's matching field entries. Both export paths stage a
 * copy of the project in a VisTemp folder under the system temp directory and run zip.exe on it
 * while a progress form reads its output. During that time the main form stays disabled and the
 * process current directory points at the temp folder. The bulk export calls
 * CreateZipFile_from_Project for each chosen project, and calls deleteProject only when a
 * non-empty archive came back.
 */
using Microsoft.VisualBasic;
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows.Forms;
using ValvoTra.My.Resources;
using JalneLia;
using WeifenLuo.WinFormsUI.Docking;

namespace ValvoTra
{
    public partial class frmMain
    {
        // =================================================================================
        public FrmBild Load_Existing_Picture(string tempProjektname, int BildNR)
        {
            // Returns the window for picture BildNR, counted from 1: either an already docked one
            // or a newly built one. The result is null when the number is out of range, the field
            // limit would be exceeded, no image file exists or any exception occurs; this variable
            // keeps its default null for exactly those paths.
            FrmBild Load_Existing_Picture = default;
            // ------------------------------------------------------------------
            try
            {
                // Picture numbers run from 1 to BildNamen.Length; with 20 names, for example, 0 or
                // 21 skip everything and give null.
                if (BildNR >= 1 & BildNR <= GlobalFile.glbProject.BildNamen.Length)
                {
                    // An already docked window with the same number is brought forward and
                    // returned instead of a second copy being opened, so the field limit check
                    // below does not run in that case.
                    foreach (Form a in dockPanel.Contents)
                    {
                        if (a is FrmBild && ((FrmBild)a).Nr == BildNR)
                        {
                            ((FrmBild)a).Show();
                            ((FrmBild)a).Activate();
                            return (FrmBild)a;
                        }
                    }
                    // The project's data folder is the project file path without its extension,
                    // e.g. "C:\Prj\Plant.prj" gives "C:\Prj\Plant".
                    string tempPicFileName = Path.GetDirectoryName(tempProjektname) + @"\" + Path.GetFileNameWithoutExtension(tempProjektname);
                    string tempImagePath = "";
                    string tempFFN = tempPicFileName + @"\FeldB";
                    string tempSTR = "";
                    // The field file name is "FeldB" plus the number padded to three digits below
                    // 1000, e.g. 7 gives "FeldB007" and 1234 gives "FeldB1234"; tempSTR is reused
                    // below for the image file names.
                    if (BildNR < 1000)
                        tempSTR = Strings.Format(BildNR, "000");
                    else
                        tempSTR = BildNR.ToString();
                    tempFFN = tempFFN + tempSTR;

                    int tempFiledatasize = 0;
                    // When the field file is missing, the count check is skipped and loading goes
                    // on.
                    if (File.Exists(tempFFN))
                    {
                        var fi = new FileInfo(tempFFN);
                        // Integer division by 316 turns the file length into an entry count; e.g.
                        // 3160 bytes give 10, and 3200 bytes also give 10.
                        tempFiledatasize = checked((int)(fi.Length / 316L));
                        {
                            // Frage auch noch auf Felder auf bestehenden Offenen Bildern ab
                            int tmpC = 0;
                            int tmpC2 = 0;
                            // Sums the controls on the picture surfaces of every open FrmBild into
                            // tmpC and counts those windows in tmpC2 for the message.
                            foreach (Form a in dockPanel.Contents)
                            {
                                if (a is FrmBild)
                                {
                                    tmpC = checked(tmpC + ((FrmBild)a).MyPicture.Controls.Count);
                                    tmpC2 = checked(tmpC2 + 1);
                                }
                            }

                            // Open controls plus the new file's entries may not exceed 9600. For
                            // example, 9595 open plus 10 new gives 9605, which stops the load with
                            // a warning and a null result, while exactly 9600 is still allowed.
                            if (checked(tmpC + tempFiledatasize) > 9600)
                            {
                                // The localized text holds placeholders $XX1 to $XX4 for the
                                // window count, open control count, new entry count and a line
                                // break.
                                string msg2 = GlobalFile.Language.GetString("*ZuvieleFelder");
                                msg2 = msg2.Replace("$XX1", tmpC2.ToString());
                                msg2 = msg2.Replace("$XX2", tmpC.ToString());
                                msg2 = msg2.Replace("$XX3", tempFiledatasize.ToString());
                                msg2 = msg2.Replace("$XX4", "\r\n");
                                _ = Interaction.MsgBox(msg2, MsgBoxStyle.Exclamation);
                                return null;
                            }
                        }
                    }

                    // Image search order: a PNG, then a BMP in the tmpImg subfolder (each path
                    // passed through GlobalFile.VorhandeneDatei), then a PNG in the project
                    // folder. Last comes the picture's BildBackgroundPicture entry, or a BMP in
                    // the project folder when that entry is null.
                    if (File.Exists(GlobalFile.VorhandeneDatei(Path.Combine(GlobalFile.glbProject.Path, "tmpImg", "Bild_" + tempSTR + ".png"))))
                        tempImagePath = GlobalFile.VorhandeneDatei(Path.Combine(GlobalFile.glbProject.Path, "tmpImg", "Bild_" + tempSTR + ".png"));
                    else if (File.Exists(GlobalFile.VorhandeneDatei(Path.Combine(GlobalFile.glbProject.Path, "tmpImg", "Bild_" + tempSTR + ".bmp"))))
                        tempImagePath = GlobalFile.VorhandeneDatei(Path.Combine(GlobalFile.glbProject.Path, "tmpImg", "Bild_" + tempSTR + ".bmp"));
                    else if (File.Exists(Path.Combine(GlobalFile.glbProject.Path, "Bild_" + tempSTR + ".png")))
                        tempImagePath = Path.Combine(GlobalFile.glbProject.Path, "Bild_" + tempSTR + ".png");
                    else
                        tempImagePath = GlobalFile.glbProject.BildBackgroundPicture[checked(BildNR - 1)] ?? Path.Combine(GlobalFile.glbProject.Path, "Bild_" + tempSTR + ".bmp");
                    tempSTR = null;
                    // If the chosen image path does not exist, nothing is opened and the method
                    // ends with null.
                    if (File.Exists(tempImagePath))
                    {
                        // The change flag is read before fields are added and set back afterwards,
                        // so opening a picture leaves the flag as it was.
                        bool tmpChangeFlag = GlobalFile.ChangeFlag();
                        var frmBild = new FrmBild(tempImagePath, BildNR);
                        frmBild.Tag = tempImagePath;
                        // A set picture name becomes the tab text, and the four-digit number is
                        // always appended, e.g. name "Pump" and number 7 give "Pump[0007]".
                        // Without a name, the suffix is added to whatever TabText the new form
                        // already has.
                        if (GlobalFile.glbProject.BildNamen[checked(BildNR - 1)] is object)
                            frmBild.TabText = GlobalFile.glbProject.BildNamen[checked(BildNR - 1)];
                        frmBild.TabText = frmBild.TabText + "[" + Strings.Format(BildNR, "0000") + "]";
                        {
                            int tmpL = 0;
                            int tmpL2 = checked(GlobalFile.glbProject.fieldProperties.Count - 1);
                            // Every entry in the project-wide field list whose BildNr matches and
                            // that is not disposed is added to the new window, in list order.
                            for (int tmpLC = tmpL; tmpLC <= tmpL2; tmpLC = checked(tmpLC + 1))
                            {
                                if (GlobalFile.glbProject.fieldProperties[tmpLC].BildNr == BildNR && !GlobalFile.glbProject.fieldProperties[tmpLC].IsDisposed)
                                    frmBild.addExistingField(GlobalFile.glbProject.fieldProperties[tmpLC], false);
                            }
                        }

                        // Sorting happens once, after all fields have been added.
                        frmBild.UsedFieldNumberList.Sort();
                        // Errors from docking or activating are ignored; the field list is still
                        // refreshed, the flag restored and the form returned.
                        try
                        {
                            frmBild.Show(dockPanel);
                            frmBild.Activate();
                        }
                        catch
                        {
                        }

                        frmBild.AktualisiereFeldListe();
                        GlobalFile.SetChangeFlag(tmpChangeFlag);
                        return frmBild;
                    }
                }
            }
            catch
            {
            }

            return Load_Existing_Picture;
        }

        // -----------------------------------------------------------------------------------------
        public FrmBild getLoadedPicture(int BildNR)
        {
            // Finds an open picture window by number without showing or activating it; returns
            // null when none is docked.
            foreach (Form a in dockPanel.Contents)
            {
                if (a is FrmBild && ((FrmBild)a).Nr == BildNR)
                    return (FrmBild)a;
            }

            return null;
        }

        // ---------------------------

        private void ToolStripButton21_Click(object sender, EventArgs e)
        {
            // Toolbar handler that only delegates to openProject.
            openProject();
        }

        // ----------------------------------------------------------------------------------------------------------
        private void ExportProjectS_and_delete()
        {
            // Bulk export: the dialog's FullName holds the chosen project names separated by CRLF.
            // Each is archived and, when its archive has content, deleted.
            var tmpForm = new frmProjektDialog(DialogMode.ExportProjectsAndDelete);
            if (tmpForm.ShowDialog() == DialogResult.OK)
            {
                // Splitting by CRLF gives one entry per line; blank or whitespace-only entries are
                // skipped in the loop below.
                string[] tmpFiles = Strings.Split(tmpForm.FullName, "\r\n", -1);
                if (tmpFiles.Length < 1)
                {
                }

                else if (Interaction.MsgBox("Export and DELETE PROJECTS ?" + "\r\n" + "\r\n" + tmpForm.FullName, MsgBoxStyle.YesNo | MsgBoxStyle.Critical | MsgBoxStyle.Question, "- !!! ATTENTION -") == MsgBoxResult.Yes)
                {
                    // The save dialog only picks a folder; each archive is named after its
                    // project, so the file name chosen here is not used.
                    var tmpDlg = new SaveFileDialog();
                    tmpDlg.Title = GlobalFile.Language.GetString("*exportProjectToTitle");
                    tmpDlg.Filter = "*.zip|*.zip";
                    tmpDlg.InitialDirectory = GlobalFile.exportPath;
                    tmpDlg.FileName = ".zip";
                    if (tmpDlg.ShowDialog() == DialogResult.OK)
                    {
                        GlobalFile.exportPath = Path.GetDirectoryName(tmpDlg.FileName);
                        // A trailing backslash is added because archive paths are built by plain
                        // concatenation, e.g. "D:\Exp" becomes "D:\Exp\", and project "Plant" then
                        // gives "D:\Exp\Plant.zip".
                        if (!GlobalFile.exportPath.EndsWith(@"\"))
                            GlobalFile.exportPath = GlobalFile.exportPath + @"\";
                        {
                            int tmpL = 0;
                            int tmpL2 = checked(tmpFiles.Length - 1);
                            for (int tmpLC = tmpL; tmpLC <= tmpL2; tmpLC = checked(tmpLC + 1))
                            {
                                string tmpfile = tmpFiles[tmpLC];
                                if (tmpfile.Trim().Length > 0)
                                {
                                    // Each project is expected as "<name>.prj" directly in
                                    // openProjectPath; names without such a file are passed over
                                    // silently.
                                    string intputFile = GlobalFile.openProjectPath + @"\" + tmpfile + ".prj";
                                    if (File.Exists(intputFile))
                                    {
                                        string outputFile = GlobalFile.exportPath + tmpfile + ".zip";
                                        // An older archive with the same name is removed first; if
                                        // that fails, the error is logged and zipping still runs.
                                        if (File.Exists(outputFile))
                                        {
                                            try
                                            {
                                                File.Delete(outputFile);
                                            }
                                            catch (Exception ex)
                                            {
                                                Exception ex2 = ex;
                                                GlobalFile.WriteToErrorLog(ex2.ToString());
                                            }
                                        }

                                        try
                                        {
                                            // The project is deleted only when the new archive's
                                            // size is above zero; CreateZipFile_from_Project
                                            // returns 0 when no archive file is found.
                                            if (CreateZipFile_from_Project(intputFile, outputFile, tmpfile) > 0)
                                                deleteProject(intputFile, tmpfile);
                                        }
                                        catch (Exception ex4)
                                        {
                                            // On an exception the main form is re-enabled, since
                                            // CreateZipFile_from_Project disables it and
                                            // re-enables it only on a normal finish; the loop then
                                            // goes on with the next name.
                                            Exception ex5 = ex4;
                                            GlobalFile.frmMain0.Enabled = true;
                                        }
                                    }
                                }
                            }
                        }

                        // The completion message appears once, after all entries have been
                        // handled, including any that failed.
                        _ = Interaction.MsgBox("DONE !!!");
                    }
                }
            }
        }

        // -------------
        public bool deleteProject(string tempProjektname, string projektname)
        {
            // Does nothing when the name matches GlobalFile.glbProject.Filename, ignoring case.
            // Otherwise it removes the .prj file, the folder of the same name with all its
            // contents, and the recent-projects entry, then rebuilds that menu.
            string tmpProjname = projektname;
            if (string.Compare(tmpProjname.ToLower(), GlobalFile.glbProject.Filename.ToLower()) == 0)
            {
            }

            else
            {
                string tmpDelpath = "";
                // Drops the last four characters, the ".prj" extension, to get the data folder,
                // e.g. "C:\Prj\Plant.prj" gives "C:\Prj\Plant".
                tmpDelpath = Strings.Left(tempProjektname, checked(tempProjektname.Length - 4));
                if (File.Exists(tempProjektname))
                    File.Delete(tempProjektname);
                if (Directory.Exists(tmpDelpath))
                    Directory.Delete(tmpDelpath, true);
                if (GlobalFile.recentProjects.Contains(tmpProjname))
                {
                    GlobalFile.recentProjects.remove(GlobalFile.recentProjects.getProject(tmpProjname));
                    // UpdateListInMenu takes the menu item by ref, so a local copy is passed and
                    // assigned back afterwards.
                    ToolStripMenuItem tmpMenu;
                    tmpMenu = ProjectGenerellToolStripMenuItem;
                    GlobalFile.recentProjects.UpdateListInMenu(ref tmpMenu);
                    ProjectGenerellToolStripMenuItem = tmpMenu;
                }
            }

            // The result is false on every path.
            return default;
        }

        // ---------------------------------------------------------
        public int CreateZipFile_from_Project(string tempProjektname, string ZipFilename, string Projektname)
        {
            // Zips one project and returns the archive size in bytes, or 0 when no archive exists
            // afterwards. The main form and the current directory are restored only after zip.exe
            // exits; an exception before that is not caught here and leaves both for the caller to
            // handle.
            string tmpPath = tempProjektname.Substring(0, checked(tempProjektname.Length - 4));
            string tmpMsg = GlobalFile.Language.GetString("*Project_Generell") + ":  " + Projektname + "\r\n" + GlobalFile.Language.GetString("*frmProgress_tarArchive") + " " + ZipFilename;
            // The progress form names the project and the archive, and starts at 10 % while the
            // temp copy is made.
            var frmProg = new frmProgress(ProgressType.Export, tmpMsg, true);
            GlobalFile.frmMain0.Enabled = false;
            frmProg.Show();
            frmProg.setOutput(GlobalFile.Language.GetString("*frmProgress_createTemp"));
            frmProg.setProgress(10);
            DirectoryInfo tmpDI;
            // The current directory is changed to the temp folder because all "VisTemp" paths
            // below are relative; it is set back when the archive is written.
            string altesVerzeichnis = Environment.CurrentDirectory;
            Environment.CurrentDirectory = Path.GetTempPath();
            // The first CreateDirectory only supplies the DirectoryInfo for the full path. The
            // folder is then deleted, together with any leftovers from an earlier export, and
            // recreated empty.
            tmpDI = Directory.CreateDirectory("VisTemp");
            if (Directory.Exists("VisTemp"))
                Directory.Delete("VisTemp", true);
            Directory.CreateDirectory("VisTemp");
            Directory.CreateDirectory("VisTemp\\" + Projektname);
            // Staging layout: VisTemp\<name>\ holds the copy of the data folder, and
            // VisTemp\<name>.Prj holds the project file.
            GlobalFile.copyDir(tmpPath, tmpDI.FullName + @"\" + Projektname);
            File.Copy(tempProjektname, tmpDI.FullName + @"\" + Projektname + ".Prj");

            // Find, Copy MeldeArchiv Data
            string tMeldeArchiv = string.Empty;
            FileStream fs;
            byte[] tPrjData;
            // For a path other than GlobalFile.glbProject.Filename, the message archive folder is
            // read from the file itself: 60 bytes from offset 1113, decoded with the system
            // default encoding and trimmed. Files shorter than 1173 bytes (1113 + 60) leave it
            // empty; for the loaded project the in-memory value is used.
            if (string.Compare(tempProjektname, GlobalFile.glbProject.Filename) != 0)
            {
                fs = new FileStream(tempProjektname, FileMode.Open, FileAccess.Read);
                // The buffer is sized to the full file length and filled with a single Read call.
                tPrjData = new byte[checked((int)(fs.Length - 1L) + 1)];
                _ = fs.Read(tPrjData, 0, tPrjData.Length);
                fs.Close();
                if (tPrjData.Length >= 1173)
                {
                    tMeldeArchiv = Encoding.Default.GetString(tPrjData, 1113, 60).Trim();
                }
            }

            // feste Länge
            else
            {
                tMeldeArchiv = GlobalFile.glbProject.MeldeArchiv;
            }

            // Only .bmp and .wav files at the top level of that folder are copied, with the
            // extension compared in lower case; an empty or missing folder adds nothing.
            if (Directory.Exists(tMeldeArchiv))
            {
                Directory.CreateDirectory("VisTemp\\meldearchiv");
                var meldefile = new DirectoryInfo(tMeldeArchiv);
                FileInfo[] files = meldefile.GetFiles();
                foreach (FileInfo f in files)
                {
                    string extention = f.Extension.ToLower();
                    if (string.Compare(extention, ".bmp") == 0 | string.Compare(extention, ".wav") == 0)
                    {
                        f.CopyTo("VisTemp\\meldearchiv\\" + f.Name);
                    }
                }
            }

            // The total number of staged files serves as the 100 % mark of the progress bar.
            int tmpAllFilesCount = countFiles(Path.GetTempPath() + @"\VisTemp");
            var myProcess = new Process();
            string tmpTarexe = "";
            if (GlobalFile.AppPath.EndsWith("\\"))
                tmpTarexe = GlobalFile.AppPath + "zip.exe";
            else
                tmpTarexe = GlobalFile.AppPath + "zip.exe";
            {
                var withBlock = myProcess.StartInfo;
                withBlock.FileName = tmpTarexe;
                // zip.exe runs recursively (-r) on "vistemp\*", relative to the temp working
                // directory, and writes to the quoted archive path.
                withBlock.Arguments = "-r \"" + ZipFilename + "\" " + "vistemp" + @"\*";
                withBlock.UseShellExecute = false;
                withBlock.RedirectStandardOutput = true;
                withBlock.WorkingDirectory = Path.GetTempPath();
                withBlock.CreateNoWindow = true;
                withBlock.WindowStyle = ProcessWindowStyle.Hidden;
                myProcess.Start();
            }
            int n = 0;
            // Each pass reads one output line and advances the bar. With 50 staged files, for
            // example, the pass with n = 25 shows 25 / 50 * 100 = 50 %; ReadLine waits until a
            // line or the end of output arrives.
            while (!myProcess.HasExited)
            {
                frmProg.setOutput(myProcess.StandardOutput.ReadLine());
                frmProg.setProgress(checked((int)Math.Round(n / (double)tmpAllFilesCount * 100.0d)));
                checked { ++n; }
            }
            frmProg.setOutput("\r\n");
            frmProg.setOutput(GlobalFile.Language.GetString("*frmProgress_archiveCreated"));
            frmProg.Close();
            // The old current directory and the enabled main form come back only here, after
            // zip.exe has exited.
            Environment.CurrentDirectory = altesVerzeichnis;
            GlobalFile.frmMain0.Enabled = true;
            try
            {
                // The archive length is cast to int and returned; a missing file or an error while
                // reading its size gives 0.
                if (File.Exists(ZipFilename))
                {
                    var f1 = My.MyProject.Computer.FileSystem.GetFileInfo(ZipFilename);
                    return checked((int)f1.Length);
                }

                return 0;
            }
            catch
            {
            }

            return 0;
        }

        // -------------------
        private void ExportProject()
        {
            // Single export: any exception is logged, shown as a message, and the main form is
            // re-enabled and brought to front in the catch block.
            try
            {
                var tmpDlg = new frmProjektDialog(DialogMode.ExportProject);
                if (tmpDlg.ShowDialog() == DialogResult.OK)
                {
                    // exportSourcePath is taken from the dialog because the project name below is
                    // computed relative to it.
                    GlobalFile.exportSourcePath = tmpDlg.FilePath;
                    string tmpfile = GlobalFile.VorhandeneDatei(tmpDlg.FullName);
                    GlobalFile.updatePaths();
                    // Paths of four characters or fewer are ignored, because the four-character
                    // ".prj" extension is cut off below.
                    if (tmpfile.Length > 4)
                    {
                        string tmpPath = tmpfile.Substring(0, checked(tmpfile.Length - 4));
                        // The project name is the extension-less path relative to
                        // exportSourcePath, without the separator, e.g. source "C:\Prj" and file
                        // "C:\Prj\Plant.prj" give "Plant", and a file in a subfolder gives
                        // "Sub\Plant". A file outside that folder makes Substring throw, which
                        // ends in the catch block.
                        string tmpProj = tmpPath.Substring(0 + GlobalFile.exportSourcePath.Length + 1, tmpPath.Length - GlobalFile.exportSourcePath.Length - 1);
                        var tmpDlg2 = new SaveFileDialog();
                        tmpDlg2.Title = GlobalFile.Language.GetString("*exportProjectToTitle");
                        tmpDlg2.Filter = "*.zip|*.zip";
                        tmpDlg2.InitialDirectory = GlobalFile.exportPath;
                        tmpDlg2.FileName = tmpProj + ".zip";
                        if (tmpDlg2.ShowDialog() == DialogResult.OK)
                        {
                            GlobalFile.exportPath = Path.GetDirectoryName(tmpDlg2.FileName);
                            GlobalFile.updatePaths();
                            string outputFile = tmpDlg2.FileName;
                            if (outputFile.Length > 0)
                            {
                                if (File.Exists(outputFile))
                                {
                                    try
                                    {
                                        File.Delete(outputFile);
                                    }
                                    catch (Exception ex)
                                    {
                                        Exception ex2 = ex;
                                        GlobalFile.WriteToErrorLog(ex2.ToString());
                                    }
                                }

                                string tmpPath0 = tmpfile.Substring(0, checked(tmpfile.Length - 4));
                                string tmpMsg = GlobalFile.Language.GetString("*Project_Generell") + ":  " + tmpProj + "\r\n" + GlobalFile.Language.GetString("*frmProgress_tarArchive") + " " + outputFile;
                                var frmProg = new frmProgress(ProgressType.Export, tmpMsg, true);
                                GlobalFile.frmMain0.Enabled = false;
                                frmProg.Show();
                                frmProg.setOutput(GlobalFile.Language.GetString("*frmProgress_createTemp"));
                                frmProg.setProgress(10);
                                DirectoryInfo tmpDI;
                                // As in CreateZipFile_from_Project, the current directory is
                                // switched to the temp folder so that the relative VisTemp paths
                                // below resolve there.
                                string altesVerzeichnis = Environment.CurrentDirectory;
                                Environment.CurrentDirectory = Path.GetTempPath();
                                tmpDI = Directory.CreateDirectory("VisTemp");
                                // If an old VisTemp folder cannot be removed, a message is shown
                                // and the export goes on with whatever is left in it.
                                try
                                {
                                    if (Directory.Exists("VisTemp"))
                                        Directory.Delete("VisTemp", true);
                                }
                                catch
                                {
                                    Interaction.MsgBox(GlobalFile.Language.GetString("*ErrorExportingProject") + "\r\n" + "\r\n" + "can't delete " + tmpDI.FullName, MsgBoxStyle.Exclamation);
                                }
                                Directory.CreateDirectory("VisTemp");
                                // Forward slashes are used here; Windows path functions accept
                                // them like backslashes.
                                Directory.CreateDirectory("VisTemp/" + tmpProj);
                                GlobalFile.copyDir(tmpPath0, tmpDI.FullName + "/" + tmpProj);
                                File.Copy(tmpfile, tmpDI.FullName + "/" + tmpProj + ".Prj");

                                // Find, Copy MeldeArchiv Data
                                string tMeldeArchiv = string.Empty;
                                FileStream fs;
                                byte[] tPrjData;
                                // The same fixed-offset read of the message archive folder as in
                                // CreateZipFile_from_Project, with the in-memory value used for
                                // the loaded project.
                                if (string.Compare(tmpfile, GlobalFile.glbProject.Filename) != 0)
                                {
                                    fs = new FileStream(tmpfile, FileMode.Open, FileAccess.Read);
                                    tPrjData = new byte[checked((int)(fs.Length - 1L) + 1)];
                                    _ = fs.Read(tPrjData, 0, tPrjData.Length);
                                    fs.Close();
                                    if (tPrjData.Length >= 1173)
                                    {
                                        tMeldeArchiv = Encoding.Default.GetString(tPrjData, 1113, 60).Trim();
                                    }
                                }

                                // feste Länge
                                else
                                {
                                    tMeldeArchiv = GlobalFile.glbProject.MeldeArchiv;
                                }

                                if (Directory.Exists(tMeldeArchiv))
                                {
                                    Directory.CreateDirectory("VisTemp/meldearchiv");
                                    var meldefile = new DirectoryInfo(tMeldeArchiv);
                                    FileInfo[] files = meldefile.GetFiles();
                                    foreach (FileInfo f in files)
                                    {
                                        string extention = f.Extension.ToLower();
                                        if (string.Compare(extention, ".bmp") == 0 | string.Compare(extention, ".wav") == 0)
                                        {
                                            f.CopyTo("VisTemp/meldearchiv/" + f.Name);
                                        }
                                    }
                                }


                                // Find, Copy Report RDLC Data
                                bool tReport = false;
                                {
                                    // Report files are included only when at least one channel of
                                    // GlobalFile.glbProject has the value 102 in column 0 of
                                    // Kanal.
                                    int tmpCha = 0;
                                    int tmpCha2 = checked(GlobalFile.GetChannelCount() - 1);
                                    for (int tmpChaC = tmpCha; tmpChaC <= tmpCha2; tmpChaC = checked(tmpChaC + 1))
                                    {
                                        if (GlobalFile.glbProject.Kanal[tmpChaC, 0] == 102)
                                        {
                                            tReport = true;
                                            break;
                                        }
                                    }
                                }

                                if (tReport)
                                {
                                    Directory.CreateDirectory("VisTemp/RDLC_Reports");
                                    {
                                        int tmpVBRDLC = 0;
                                        int tmpVBRDLC2 = checked(GlobalFile.GetChannelCount() - 1);
                                        // For each such channel, <RemoteName>.rdlc and
                                        // <RemoteName>.png are copied from the application's
                                        // RDLC_Reports folder when present; a name already staged
                                        // by an earlier channel is not copied again.
                                        for (int tmpVBRDLCC = tmpVBRDLC; tmpVBRDLCC <= tmpVBRDLC2; tmpVBRDLCC = checked(tmpVBRDLCC + 1))
                                        {
                                            if (GlobalFile.glbProject.Kanal[tmpVBRDLCC, 0] == 102)
                                            {
                                                string SrcFile = GlobalFile.AppPath + @"RDLC_Reports\" + GlobalFile.glbProject.RemoteName[tmpVBRDLCC].Trim() + ".rdlc";
                                                if (File.Exists(SrcFile))
                                                {
                                                    string DstFile = "VisTemp/RDLC_Reports/" + GlobalFile.glbProject.RemoteName[tmpVBRDLCC].Trim() + ".rdlc";
                                                    if (!File.Exists(DstFile))
                                                    {
                                                        File.Copy(SrcFile, DstFile, true);
                                                    }
                                                }

                                                SrcFile = GlobalFile.AppPath + @"RDLC_Reports\" + GlobalFile.glbProject.RemoteName[tmpVBRDLCC].Trim() + ".png";
                                                if (File.Exists(SrcFile))
                                                {
                                                    string DstFile = "VisTemp/RDLC_Reports/" + GlobalFile.glbProject.RemoteName[tmpVBRDLCC].Trim() + ".png";
                                                    if (!File.Exists(DstFile))
                                                    {
                                                        File.Copy(SrcFile, DstFile, true);
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }

                                // GetTempPath ends in a separator, so plain concatenation gives
                                // the staged VisTemp folder.
                                int tmpAllFilesCount = countFiles(Path.GetTempPath() + "VisTemp");
                                var myProcess = new Process();
                                string tmpTarexe = "";
                                if (GlobalFile.AppPath.EndsWith("\\"))
                                    tmpTarexe = GlobalFile.AppPath + "zip.exe";
                                else
                                    tmpTarexe = GlobalFile.AppPath + "zip.exe";
                                {
                                    var withBlock = myProcess.StartInfo;
                                    withBlock.FileName = tmpTarexe;
                                    withBlock.Arguments = "-r \"" + outputFile + "\" " + "vistemp" + @"\*";
                                    withBlock.UseShellExecute = false;
                                    withBlock.RedirectStandardOutput = true;
                                    withBlock.WorkingDirectory = Path.GetTempPath();
                                    withBlock.CreateNoWindow = true;
                                    withBlock.WindowStyle = ProcessWindowStyle.Hidden;
                                    myProcess.Start();
                                }
                                int n = 0;
                                while (!myProcess.HasExited)
                                {
                                    frmProg.setOutput(myProcess.StandardOutput.ReadLine());
                                    frmProg.setProgress(checked((int)Math.Round(n / (double)tmpAllFilesCount * 100.0d)));
                                    checked { ++n; }
                                }
                                frmProg.setOutput("\r\n");
                                frmProg.setOutput(GlobalFile.Language.GetString("*frmProgress_archiveCreated"));
                                frmProg.Close();
                                // The current directory is restored and the main form re-enabled
                                // once zip.exe has exited.
                                Environment.CurrentDirectory = altesVerzeichnis;
                                GlobalFile.frmMain0.Enabled = true;
                                // Like the bulk export, this single export also restores the
                                // main window after an error in its catch block.
                                GlobalFile.frmMain0.BringToFront();
                            }
                        }
                    }
                }
            }
            catch (Exception ex2)
            {
                // Error path: one localized message, full details to the error log, then the main
                // form is enabled again.
                Interaction.MsgBox(GlobalFile.Language.GetString("*ErrorExportingProject"), MsgBoxStyle.Exclamation);
                GlobalFile.WriteToErrorLog(ex2.ToString());
                GlobalFile.frmMain0.Enabled = true;
                GlobalFile.frmMain0.BringToFront();
            }
        }

        // ====================================================================================
        private int countFiles(string dir)
        {
            // Recursively counts the files below dir, without counting directories themselves;
            // e.g. two files plus a subfolder holding three files give 5. GetFileSystemInfos
            // throws when dir does not exist.
            int count = 0;
            var curdir = new DirectoryInfo(dir);
            if (curdir is not null)
            {
                FileSystemInfo[] fsi = curdir.GetFileSystemInfos();
                foreach (FileSystemInfo fi1 in fsi)
                {
                    if (fi1 is FileInfo)
                    {
                        checked { count++; }
                    }
                    else if (fi1 is DirectoryInfo)
                    {
                        count = checked(count + countFiles(((DirectoryInfo)fi1).FullName));
                    }
                }
            }
            return count;
        }

        // ========================================================
        private void CheckUserFiles(string srcPath, string tarPath)
        {
            // Compares user data in srcPath and tarPath and, when both hold the same files, asks
            // whether to overwrite. Answering No copies the tarPath versions into srcPath,
            // replacing same-named files there; nothing happens unless both paths are non-null,
            // existing folders.
            string[] madata = null;
            string[] madata2 = null;
            string[] logview = null;
            string[] logview2 = null;
            string[] systemdata = null;
            string[] systemdata2 = null;
            bool dodelmadata = false;
            try
            {
                if (srcPath is not null && Directory.Exists(srcPath) && tarPath is not null && Directory.Exists(tarPath))
                {
                    // The five system data files are paired by index: systemdata[i] in tarPath and
                    // systemdata2[i] in srcPath have the same file name.
                    systemdata = new[] { Path.Combine(tarPath, "VDF_Sav.bin"), Path.Combine(tarPath, "VBeNa84.dat"), Path.Combine(tarPath, "VRe84.dat"), Path.Combine(tarPath, "VSec84.dat"), Path.Combine(tarPath, "VREEXT84.dat") };
                    systemdata2 = new[] { Path.Combine(srcPath, "VDF_Sav.bin"), Path.Combine(srcPath, "VBeNa84.dat"), Path.Combine(srcPath, "VRe84.dat"), Path.Combine(srcPath, "VSec84.dat"), Path.Combine(srcPath, "VREEXT84.dat") };
                    // DBReport_* and LOGVIEW_* files are listed from the top level of each folder
                    // only.
                    madata = Directory.GetFiles(tarPath, "DBReport_*", SearchOption.TopDirectoryOnly);
                    madata2 = Directory.GetFiles(srcPath, "DBReport_*", SearchOption.TopDirectoryOnly);
                    logview = Directory.GetFiles(tarPath, "LOGVIEW_*", SearchOption.TopDirectoryOnly);
                    logview2 = Directory.GetFiles(srcPath, "LOGVIEW_*", SearchOption.TopDirectoryOnly);
                    {
                        int tmpSD = 0;
                        int tmpSD2 = checked(systemdata.Length - 1);
                        for (int tmpSDC = tmpSD; tmpSDC <= tmpSD2; tmpSDC = checked(tmpSDC + 1))
                        {
                            // A conflict is found when one system data file exists on both sides
                            // or when a DBReport_ or LOGVIEW_ file has the same file name in both
                            // lists, compared without regard to case.
                            if (File.Exists(systemdata[tmpSDC]) && File.Exists(systemdata2[tmpSDC]))
                            {
                                dodelmadata = true;
                                break;
                            }
                        }
                    }

                    // The nested search stops at the first name found in both lists. The inner
                    // break leaves only the inner loop, so the outer loop checks the flag to stop
                    // as well.
                    if (madata is not null && madata.Length > 0 && madata2 is not null && madata2.Length > 0)
                    {
                        int tmpSiHi = 0;
                        int tmpSiHi2 = checked(madata.Length - 1);
                        for (int tmpSiHiC = tmpSiHi; tmpSiHiC <= tmpSiHi2; tmpSiHiC = checked(tmpSiHiC + 1))
                        {
                            int tmpSiHi3 = 0;
                            int tmpSiHi4 = checked(madata2.Length - 1);
                            for (int tmpSiHiC2 = tmpSiHi3; tmpSiHiC2 <= tmpSiHi4; tmpSiHiC2 = checked(tmpSiHiC2 + 1))
                            {
                                if (string.Compare(Path.GetFileName(madata[tmpSiHiC]), Path.GetFileName(madata2[tmpSiHiC2]), true) == 0)
                                {
                                    dodelmadata = true;
                                    break;
                                }
                            }

                            if (dodelmadata)
                            {
                                break;
                            }
                        }
                    }

                    // Same case-insensitive name match for LOGVIEW_ files; a conflict found
                    // earlier makes this loop stop after its first outer pass.
                    if (logview is not null && logview.Length > 0 && logview2 is not null && logview2.Length > 0)
                    {
                        int tmpGU = 0;
                        int tmpGU2 = checked(logview.Length - 1);
                        for (int tmpGUC = tmpGU; tmpGUC <= tmpGU2; tmpGUC = checked(tmpGUC + 1))
                        {
                            int tmpGU3 = 0;
                            int tmpGU4 = checked(logview2.Length - 1);
                            for (int tmpGUC2 = tmpGU3; tmpGUC2 <= tmpGU4; tmpGUC2 = checked(tmpGUC2 + 1))
                            {
                                if (string.Compare(Path.GetFileName(logview[tmpGUC]), Path.GetFileName(logview2[tmpGUC2]), true) == 0)
                                {
                                    dodelmadata = true;
                                    break;
                                }
                            }

                            if (dodelmadata)
                            {
                                break;
                            }
                        }
                    }

                    // The question is asked only when a conflict was found, and only the No answer
                    // changes files; Yes leaves both folders as they are.
                    if (dodelmadata && Interaction.MsgBox(GlobalFile.Language.GetString("*ImportOverwriteUserFiles"), MsgBoxStyle.YesNo) == MsgBoxResult.No)
                    {
                        int tmpVBW = 0;
                        int tmpVBW2 = checked(systemdata2.Length - 1);
                        // Each system file present in tarPath is copied over its srcPath twin; a
                        // failed copy is ignored and the remaining copies still run.
                        for (int tmpVBWC = tmpVBW; tmpVBWC <= tmpVBW2; tmpVBWC = checked(tmpVBWC + 1))
                        {
                            try
                            {
                                if (File.Exists(systemdata[tmpVBWC]))
                                    File.Copy(systemdata[tmpVBWC], systemdata2[tmpVBWC], true);
                            }
                            catch
                            {
                            }
                        }

                        if (madata is not null && madata.Length > 0)
                        {
                            int tmpZK = 0;
                            int tmpZK2 = checked(madata.Length - 1);
                            for (int tmpZKC = tmpZK; tmpZKC <= tmpZK2; tmpZKC = checked(tmpZKC + 1))
                            {
                                try
                                {
                                    // Every DBReport_ file of tarPath is copied into srcPath with
                                    // overwrite, not only the names that clashed; LOGVIEW_ files
                                    // are handled the same way below.
                                    File.Copy(madata[tmpZKC], Path.Combine(srcPath, Path.GetFileName(madata[tmpZKC])), true);
                                }
                                catch
                                {
                                }
                            }
                        }

                        if (logview is not null && logview.Length > 0)
                        {
                            int tmpHJ = 0;
                            int tmpHJ2 = checked(logview.Length - 1);
                            for (int tmpHJC = tmpHJ; tmpHJC <= tmpHJ2; tmpHJC = checked(tmpHJC + 1))
                            {
                                try
                                {
                                    File.Copy(logview[tmpHJC], Path.Combine(srcPath, Path.GetFileName(logview[tmpHJC])), true);
                                }
                                catch
                                {
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Errors outside the per-file copies are logged and end the check without copying
                // further.
                Exception ex2 = ex;
                GlobalFile.WriteToErrorLog(ex2.ToString());
            }

            finally
            {
                madata = null;
                madata2 = null;
                logview = null;
                logview2 = null;
                systemdata = null;
                systemdata2 = null;
            }
        }

        private bool Is_Old_VISAM_Project(string ProjectFile)
        {
            // Reads the whole project file and returns true when the byte at offset 517 is 0, 1 or
            // 2. Any other value or a missing file gives false; a file shorter than 518 bytes
            // makes the index throw, and that is not caught here.
            bool Is_Old_VISAM_Project = default;
            if (File.Exists(ProjectFile))
            {
                FileStream fs;
                byte[] tPrjData;
                byte tVBServ;
                fs = new FileStream(ProjectFile, FileMode.Open, FileAccess.Read);
                tPrjData = new byte[checked((int)(fs.Length - 1L) + 1)];
                fs.Read(tPrjData, 0, checked((int)(fs.Length)));
                fs.Close();
                tVBServ = tPrjData[517];
                tPrjData = null;
                switch (tVBServ)
                {
                    case 0:
                    case 1:
                    case 2:
                        {
                            return true;
                        }
                }
            }

            return Is_Old_VISAM_Project;
        }
    }
}
