/*
 * Loads and saves the symbol manager's data on disk and copies dragged symbols between grids.
 * Symbols live in group folders named 00–99 under a base directory, and each image is named by a
 * two-digit cell index (row*10 + column). loadSymbols reads those images into a 10×10 DataTable of
 * Image cells through loadSymbol. Group names are kept in one file of 100 fixed 50-character
 * slots, and group colours in a file with one ARGB integer per line. copySymbols writes files into
 * the target group and reloads the changed cells through loadSymbol. Every method catches its own
 * exceptions; most log them, while the image and cell-size methods discard them.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public partial class frmSymbolManager : Form
    {
        /// <summary>
        /// Removes every cached image entry for symbol nr of group gr, so the next lookup has to
        /// read the file from disk again. Keys are built from GlobalFile.SymbolPath, not from the
        /// project path, and each key is checked before it is removed, so a symbol that was never
        /// cached causes no change.
        /// </summary>
        private void DeleteSymbolFromCache(int gr, int nr)
        {
            try
            {
                // The key base is the lower-cased full path without an extension. For gr=4 and
                // nr=12 it is "<SymbolPath>\04\12", and the suffixes below are appended to that
                // base.
                string symbolname = System.IO.Path.Combine(GlobalFile.SymbolPath, Strings.Format(gr, "00") + "\\" + Strings.Format(nr, "00")).ToLower();
                // Four numbered variants (_0 to _3) are cleared for the path without an extension,
                // then the same four for .bmp, .png and .wmf, which makes sixteen possible keys in
                // all.
                if (GlobalFile.SymbolCACHETable.ContainsKey(symbolname + "_0"))
                {
                    GlobalFile.SymbolCACHETable.Remove(symbolname + "_0");
                }

                if (GlobalFile.SymbolCACHETable.ContainsKey(symbolname + "_1"))
                {
                    GlobalFile.SymbolCACHETable.Remove(symbolname + "_1");
                }

                if (GlobalFile.SymbolCACHETable.ContainsKey(symbolname + "_2"))
                {
                    GlobalFile.SymbolCACHETable.Remove(symbolname + "_2");
                }

                if (GlobalFile.SymbolCACHETable.ContainsKey(symbolname + "_3"))
                {
                    GlobalFile.SymbolCACHETable.Remove(symbolname + "_3");
                }

                // These are the same four variants keyed with the .bmp extension in the path.
                if (GlobalFile.SymbolCACHETable.ContainsKey(symbolname + ".bmp_0"))
                {
                    GlobalFile.SymbolCACHETable.Remove(symbolname + ".bmp_0");
                }

                if (GlobalFile.SymbolCACHETable.ContainsKey(symbolname + ".bmp_1"))
                {
                    GlobalFile.SymbolCACHETable.Remove(symbolname + ".bmp_1");
                }

                if (GlobalFile.SymbolCACHETable.ContainsKey(symbolname + ".bmp_2"))
                {
                    GlobalFile.SymbolCACHETable.Remove(symbolname + ".bmp_2");
                }

                if (GlobalFile.SymbolCACHETable.ContainsKey(symbolname + ".bmp_3"))
                {
                    GlobalFile.SymbolCACHETable.Remove(symbolname + ".bmp_3");
                }

                // These are the same four variants keyed with the .png extension in the path.
                if (GlobalFile.SymbolCACHETable.ContainsKey(symbolname + ".png_0"))
                {
                    GlobalFile.SymbolCACHETable.Remove(symbolname + ".png_0");
                }

                if (GlobalFile.SymbolCACHETable.ContainsKey(symbolname + ".png_1"))
                {
                    GlobalFile.SymbolCACHETable.Remove(symbolname + ".png_1");
                }

                if (GlobalFile.SymbolCACHETable.ContainsKey(symbolname + ".png_2"))
                {
                    GlobalFile.SymbolCACHETable.Remove(symbolname + ".png_2");
                }

                if (GlobalFile.SymbolCACHETable.ContainsKey(symbolname + ".png_3"))
                {
                    GlobalFile.SymbolCACHETable.Remove(symbolname + ".png_3");
                }

                // These are the same four variants keyed with the .wmf extension in the path.
                if (GlobalFile.SymbolCACHETable.ContainsKey(symbolname + ".wmf_0"))
                {
                    GlobalFile.SymbolCACHETable.Remove(symbolname + ".wmf_0");
                }

                if (GlobalFile.SymbolCACHETable.ContainsKey(symbolname + ".wmf_1"))
                {
                    GlobalFile.SymbolCACHETable.Remove(symbolname + ".wmf_1");
                }

                if (GlobalFile.SymbolCACHETable.ContainsKey(symbolname + ".wmf_2"))
                {
                    GlobalFile.SymbolCACHETable.Remove(symbolname + ".wmf_2");
                }

                if (GlobalFile.SymbolCACHETable.ContainsKey(symbolname + ".wmf_3"))
                {
                    GlobalFile.SymbolCACHETable.Remove(symbolname + ".wmf_3");
                }
            }
            catch (Exception ex)
            {
                // A failure while building the path or changing the cache is logged and not
                // rethrown, so the caller carries on as if the entries were removed.
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }

        /// <summary>
        /// Returns 100 flags, one per group folder 00–99 under dir. A flag is true when that folder
        /// holds at least one file that isImage accepts. Groups with a missing folder, or with only
        /// non-image files, stay false.
        /// </summary>
        private bool[] getGroupStatus(string dir)
        {
            bool[] result = null;
            string sDirGroup = null;
            System.IO.DirectoryInfo dirinfo = null;
            System.IO.FileInfo[] files = null;
            
            try
            {
                // The array is created before any disk access. A null or missing dir therefore
                // returns all false and never null, and an exception partway through returns the
                // flags found up to that point.
                result = new bool[100];
                if (dir != null && System.IO.Directory.Exists(dir))
                {
                    var loopTo = 99;
                    for (int i = 0; i <= loopTo; i++)
                    {
                        // Group folders use two digits, so group 7 is "<dir>\07".
                        sDirGroup = System.IO.Path.Combine(dir, Strings.Format(i, "00"));
                        if (System.IO.Directory.Exists(sDirGroup))
                        {
                            dirinfo = new System.IO.DirectoryInfo(sDirGroup);
                            files = dirinfo.GetFiles();
                            foreach (System.IO.FileInfo f in files)
                            {
                                // The loop stops at the first image, because one image is enough
                                // to mark the group as used.
                                if (isImage(f.FullName))
                                {
                                    result[i] = true;
                                    break;
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
            finally
            {
                sDirGroup = null;
                dirinfo = null;
                files = null;
            }
            return result;
        }

        /// <summary>
        /// Fills cmbProjects with one CALLAROProject for each subfolder of the default project
        /// directory, sorted. A localized entry for the built-in symbols is put at the top and
        /// selected.
        /// </summary>
        private void loadProjects()
        {
            List<CALLAROProject> projects = null;
            string[] strProjects = null;
            
            try
            {
                projects = new List<CALLAROProject>();
                // Every subfolder is treated as a project, with no check of its contents.
                strProjects = System.IO.Directory.GetDirectories(GlobalFile.DefaultProjectDirectory);
                if (strProjects != null && strProjects.Length > 0)
                {
                    int loopTo = strProjects.Length - 1;
                    for (int i = 0; i <= loopTo; i++)
                        projects.Add(new CALLAROProject(strProjects[i]));
                }

                var withBlock = cmbProjects;
                // The items are appended to the combo box as they are, so a second call adds the
                // projects again next to the existing ones.
                withBlock.Items.AddRange(projects.ToArray());
                // Turning Sorted on sorts the items that are present now. Turning it off again
                // stops the combo box from re-sorting, so the insert at index 0 stays first.
                withBlock.Sorted = true;
                withBlock.Sorted = false;
                withBlock.Items.Insert(0, GlobalFile.Language.GetString("*frmSymbolManager_grpCALLAROSymbols"));
                // Index 0 is the built-in symbols entry, so the form always starts on it when the
                // list loads without error.
                withBlock.SelectedIndex = 0;
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
            finally
            {
                strProjects = null;
                projects = null;
            }
        }

        /// <summary>
        /// Fills the first column of dt with group names read from a language-specific file of 100
        /// slots of 50 characters. With usedGroupsOnly, dt is rebuilt with one row for each group
        /// folder that contains files, and _usedGroups maps each row back to its group number.
        /// Without it, dt is padded to 100 rows and row i holds the name of group i.
        /// </summary>
        private void loadGroupNames(string dir, System.Data.DataTable dt, bool usedGroupsOnly)
        {
            string sGroupNameFile = null;
            string strTemp = null;
            System.IO.FileStream fsGroupNames = null;
            System.Data.DataRow dr = null;
            byte[] GroupNames = null;
            bool bGroupNamesLoaded = false;
            
            try
            {
                if (dt != null)
                {
                    // A table with no columns gets a single string column, because every later
                    // step writes to column 0.
                    if (dt.Columns.Count < 1)
                    {
                        dt.Columns.Add("GroupName", typeof(string));
                    }

                    if (usedGroupsOnly)
                    {
                        // In this mode the rows are rebuilt from nothing and _usedGroups is
                        // refilled. Row n then belongs to group _usedGroups[n], not to group n.
                        dt.Rows.Clear();
                        if (_usedGroups is null)
                        {
                            _usedGroups = new List<int>();
                        }
                        else
                        {
                            _usedGroups.Clear();
                        }

                        int i = 0;
                        do
                        {
                            // Any file counts here, not only images as in getGroupStatus. For
                            // example, folders 00, 03 and 10 holding files give _usedGroups = [0,
                            // 3, 10].
                            if (System.IO.Directory.Exists(System.IO.Path.Combine(dir, Strings.Format(i, "00"))))
                            {
                                string[] files = System.IO.Directory.GetFiles(System.IO.Path.Combine(dir, Strings.Format(i, "00")));
                                if (files != null && files.Length > 0)
                                {
                                    _usedGroups.Add(i);
                                }

                                files = null;
                            }

                            i = checked(i + 1);
                        }
                        while (i <= 99);
                    }
                    else if (dt.Rows.Count < 100)
                    {
                        // Rows are added up to index 99, so the table holds 100 rows whatever
                        // count it started with below 100. A table that already has 100 rows or
                        // more is left alone.
                        int i = dt.Rows.Count;
                        checked
                        {
                            for (; i <= 99; i++)
                            {
                                dr = dt.NewRow();
                                dt.Rows.Add(dr);
                            }
                        }
                    }

                    // Load SymbolName-file
                    if (dir is not null && string.Compare(dir, string.Empty) != 0)
                    {
                        // German reads "SymbName" and English reads "SymbNaEn". Any other language
                        // leaves the path null, and File.Exists then returns false, so every name
                        // falls back to empty.
                        switch (GlobalFile.Language.Sprache)
                        {
                            case Lang.Deutsch:
                                {
                                    sGroupNameFile = System.IO.Path.Combine(dir, "SymbName");
                                    break;
                                }

                            case Lang.Englisch:
                                {
                                    sGroupNameFile = System.IO.Path.Combine(dir, "SymbNaEn");
                                    break;
                                }
                        }

                        if (System.IO.File.Exists(sGroupNameFile))
                        {
                            fsGroupNames = new System.IO.FileStream(sGroupNameFile, System.IO.FileMode.Open, System.IO.FileAccess.Read);
                            if (fsGroupNames.Length > 0L)
                            {
                                bGroupNamesLoaded = true;
                                // The whole file is read into one buffer. The length minus one
                                // plus one is simply the file length.
                                GroupNames = new byte[(int)fsGroupNames.Length - 1 + 1];
                                fsGroupNames.Read(GroupNames, 0, (int)fsGroupNames.Length);
                                // The bytes are decoded as UTF-7. Slots are cut from the decoded
                                // text by character position, not by byte position.
                                strTemp = System.Text.Encoding.UTF7.GetString(GroupNames);
                                if (usedGroupsOnly)
                                {
                                    int i = 0;
                                    do
                                    {
                                        // Groups are visited in ascending order, and one row is
                                        // appended for each used group, which keeps the row order
                                        // the same as the order in _usedGroups.
                                        if (_usedGroups != null && _usedGroups.Contains(i))
                                        {
                                            dr = dt.NewRow();
                                            dt.Rows.Add(dr);
                                            // Group i takes characters i*50 to i*50+49, trimmed;
                                            // group 3, for example, takes characters 150–199. A
                                            // file too short to hold the whole slot gives an empty
                                            // name instead of a partial one.
                                            if (strTemp.Length >= i * 50 + 50)
                                            {
                                                dt.Rows[dt.Rows.Count - 1][0] = strTemp.Substring(i * 50, 50).Trim();
                                            }
                                            else
                                            {
                                                dt.Rows[dt.Rows.Count - 1][0] = string.Empty;
                                            }
                                        }

                                        i = checked(i + 1);
                                    }
                                    while (i <= 99);
                                }
                                else
                                {
                                    // Here the row index is the group number itself. Any rows past
                                    // 100 always find the text too short and get an empty name.
                                    int loopTo = dt.Rows.Count - 1;
                                    for (int i = 0; i <= loopTo; i++)
                                    {
                                        if (strTemp.Length >= i * 50 + 50)
                                        {
                                            dt.Rows[i][0] = strTemp.Substring(i * 50, 50).Trim();
                                        }
                                        else
                                        {
                                            dt.Rows[i][0] = string.Empty;
                                        }
                                    }
                                }
                            }
                        }

                        // This branch runs when the file is missing, empty or unknown for the
                        // language. It still builds the same rows, with every name empty, so the
                        // table layout does not depend on the file existing.
                        if (!bGroupNamesLoaded)
                        {
                            if (usedGroupsOnly)
                            {
                                int i = 0;
                                do
                                {
                                    if (_usedGroups != null && _usedGroups.Contains(i))
                                    {
                                        dr = dt.NewRow();
                                        dt.Rows.Add(dr);
                                        dt.Rows[dt.Rows.Count - 1][0] = string.Empty;
                                    }

                                    i = checked(i + 1);
                                }
                                while (i <= 99);
                            }
                            else
                            {
                                int loopTo1 = dt.Rows.Count - 1;
                                for (int i = 0; i <= loopTo1; i++)
                                    dt.Rows[i][0] = string.Empty;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
            finally
            {
                sGroupNameFile = null;
                strTemp = null;
                dr = null;
                GroupNames = null;
                // The stream is opened only when the file exists, so it can still be null at this
                // point. It is closed here on every path, including after an exception.
                if (fsGroupNames != null)
                {
                    fsGroupNames.Close();
                    fsGroupNames.Dispose();
                    fsGroupNames = null;
                }
            }
        }

        /// <summary>
        /// Rewrites the whole group-name file for the current language from dt. Slot i takes the
        /// first column of row i, which matches the 100-row layout loadGroupNames builds when
        /// usedGroupsOnly is false. Nothing is written when dt or dir is null or empty.
        /// </summary>
        private void saveGroupNames(string dir, System.Data.DataTable dt)
        {
            string sGroupNameFile = null;
            System.Text.StringBuilder sbTemp = null;
            string strTemp = null;
            System.IO.FileStream fsGroupNames = null;
            byte[] sGroupNames = null;
            
            try
            {
                if (dt != null && dir is not null && string.Compare(dir, string.Empty) != 0)
                {
                    // The file is chosen the same way as in loadGroupNames, so names saved here
                    // are read back in the same language.
                    switch (GlobalFile.Language.Sprache)
                    {
                        case Lang.Deutsch:
                            {
                                sGroupNameFile = System.IO.Path.Combine(dir, "SymbName");
                                break;
                            }

                        case Lang.Englisch:
                            {
                                sGroupNameFile = System.IO.Path.Combine(dir, "SymbNaEn");
                                break;
                            }
                    }

                    // Exactly 100 slots are built, one for each index from 0 to 99, whatever the
                    // row count of dt.
                    if (dt.Columns.Count >= 1)
                    {
                        sbTemp = new System.Text.StringBuilder();
                        int i = 0;
                        checked
                        {
                            do
                            {
                                if (dt.Rows.Count > i)
                                {
                                    // Only string cells are kept. DBNull and other values become
                                    // 50 spaces, so a row that was never named saves as an empty
                                    // slot.
                                    if (dt.Rows[i][0] != null && dt.Rows[i][0] is string)
                                    {
                                        // PadRight fills a name out to 50 characters with trailing
                                        // spaces, which loadGroupNames removes again with Trim.
                                        strTemp = dt.Rows[i][0].ToString().PadRight(50);
                                    }
                                    else
                                    {
                                        strTemp = string.Empty.PadRight(50);
                                    }

                                    sbTemp.Append(strTemp);
                                }
                                else
                                {
                                    // Rows missing from a short table are stored as blank slots,
                                    // which keeps the later slots at their fixed offsets.
                                    sbTemp.Append(string.Empty.PadRight(50));
                                }

                                i++;
                            }
                            while (i <= 99);
                        }

                        strTemp = sbTemp.ToString();
                    }
                    else
                    {
                        // A table without columns saves 100 blank slots, or 5000 spaces.
                        strTemp = string.Empty.PadRight(5000);
                    }

                    if (strTemp is not null)
                    {
                        // The text is encoded as UTF-7, matching the decoding in loadGroupNames.
                        sGroupNames = System.Text.Encoding.UTF7.GetBytes(strTemp);
                        // FileMode.Create overwrites or truncates any existing file, so the old
                        // contents are replaced completely.
                        fsGroupNames = new System.IO.FileStream(sGroupNameFile, System.IO.FileMode.Create, System.IO.FileAccess.Write);
                        fsGroupNames.Write(sGroupNames, 0, sGroupNames.Length);
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
            finally
            {
                sGroupNameFile = null;
                strTemp = null;
                sGroupNames = null;
                sbTemp = null;
                if (fsGroupNames != null)
                {
                    fsGroupNames.Close();
                    fsGroupNames.Dispose();
                    fsGroupNames = null;
                }
            }
        }

        /// <summary>
        /// Changes the name of one group in the group-name file by reading the whole text,
        /// replacing the 50-character slot at groupIndex*50, and writing the text back. The other
        /// 99 slots keep their stored text.
        /// </summary>
        private void saveGroupName(string dir, int groupIndex, string groupName)
        {
            string sGroupNameFile = null;
            string strTemp = null;
            System.IO.FileStream fsGroupNames = null;
            byte[] sGroupNames = null;
            
            try
            {
                // Load SymbolName-file
                if (dir is not null && string.Compare(dir, string.Empty) != 0)
                {
                    switch (GlobalFile.Language.Sprache)
                    {
                        case Lang.Deutsch:
                            {
                                sGroupNameFile = System.IO.Path.Combine(dir, "SymbName");
                                break;
                            }

                        case Lang.Englisch:
                            {
                                sGroupNameFile = System.IO.Path.Combine(dir, "SymbNaEn");
                                break;
                            }
                    }

                    // A missing or empty file leaves strTemp null, and the code below then starts
                    // from 5000 blank characters.
                    if (System.IO.File.Exists(sGroupNameFile))
                    {
                        fsGroupNames = System.IO.File.Open(sGroupNameFile, System.IO.FileMode.Open, System.IO.FileAccess.Read);
                        if (fsGroupNames.Length > 0L)
                        {
                            sGroupNames = new byte[(int)fsGroupNames.Length - 1 + 1];
                            fsGroupNames.Read(sGroupNames, 0, (int)fsGroupNames.Length);
                            // The read stream is closed before the same file is opened again with
                            // FileMode.Create for writing. Leaving it open would hold a handle on
                            // the file during that second open.
                            fsGroupNames.Close();
                            fsGroupNames.Dispose();
                            fsGroupNames = null;
                            strTemp = System.Text.Encoding.UTF7.GetString(sGroupNames, 0, sGroupNames.Length);
                            // Short files are padded to 5000 characters so that any slot from 0 to
                            // 99 can be removed and reinserted. A longer file keeps its extra
                            // text.
                            if (strTemp.Length < 5000)
                            {
                                strTemp = strTemp.PadRight(5000);
                            }
                        }
                    }

                    if (strTemp is null)
                    {
                        strTemp = string.Empty.PadRight(5000);
                    }

                    // A null name clears the slot to 50 spaces.
                    if (groupName is null)
                    {
                        // An index outside 0–99 makes Remove throw on the 5000-character text. The
                        // exception is logged, and the file stays unchanged because the write
                        // comes later.
                        strTemp = strTemp.Remove(groupIndex * 50, 50).Insert(groupIndex * 50, string.Empty.PadRight(50));
                    }
                    else if (groupName.Length > 50)
                    {
                        // Names longer than 50 characters are cut to their first 50, so the slot
                        // width never changes.
                        strTemp = strTemp.Remove(groupIndex * 50, 50).Insert(groupIndex * 50, groupName.Substring(0, 50));
                    }
                    else
                    {
                        // Shorter names are padded with spaces. For example, groupIndex 7 and
                        // "Ventile" fill characters 350–399 with "Ventile" and 43 spaces.
                        strTemp = strTemp.Remove(groupIndex * 50, 50).Insert(groupIndex * 50, groupName.PadRight(50));
                    }

                    if (strTemp is not null)
                    {
                        sGroupNames = System.Text.Encoding.UTF7.GetBytes(strTemp);
                        // The full text, including the untouched slots, replaces the file. The
                        // stream is closed in the finally block.
                        fsGroupNames = new System.IO.FileStream(sGroupNameFile, System.IO.FileMode.Create, System.IO.FileAccess.Write);
                        fsGroupNames.Write(sGroupNames, 0, sGroupNames.Length);
                        // Closed in Finally
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
            finally
            {
                sGroupNameFile = null;
                strTemp = null;
                sGroupNames = null;
                if (fsGroupNames != null)
                {
                    fsGroupNames.Close();
                    fsGroupNames.Dispose();
                    fsGroupNames = null;
                }
            }
        }

        /// <summary>
        /// Returns 100 group colours. Line i of "&lt;dir&gt;\GroupColors" holds the ARGB integer
        /// for group i. Groups without a line, or with a blank or unparsable line, stay white.
        /// </summary>
        private Color[] LoadGroupColors(string dir)
        {
            Color[] groupColors = null;
            System.IO.StreamReader fsGroupColors = null;
            string sGroupColorFile = null;
            string strTemp = null;
            
            try
            {
                // The defaults are filled first, so a missing file or an exception still returns a
                // full array of white colours and never null.
                groupColors = new Color[100];
                int i = 0;
                checked
                {
                    do
                    {
                        groupColors[i] = Color.White;
                        i++;
                    }
                    while (i <= 99);
                }

                sGroupColorFile = System.IO.Path.Combine(dir, "GroupColors");
                if (System.IO.File.Exists(sGroupColorFile))
                {
                    i = 0;
                    fsGroupColors = new System.IO.StreamReader(sGroupColorFile);
                    checked
                    {
                        // At most 100 lines are used, and any further lines in the file are
                        // ignored.
                        while (fsGroupColors.Peek() > -1 && i < groupColors.Length)
                        {
                            strTemp = fsGroupColors.ReadLine();
                            if (strTemp is not null && string.Compare(strTemp, string.Empty) != 0)
                            {
                                strTemp = strTemp.Trim();
                                // Values round-trip with SaveGroupColors. White is written as "-1"
                                // (0xFFFFFFFF), and FromArgb(-1) gives white again.
                                if (int.TryParse(strTemp, out int tempint))
                                {
                                    try
                                    {
                                        groupColors[i] = Color.FromArgb(tempint);
                                    }
                                    catch (Exception ex)
                                    {
                                        ProjectData.SetProjectError(ex);
                                        ProjectData.ClearProjectError();
                                    }
                                }
                            }

                            // The index moves on for every line, even a blank or invalid one, so
                            // line numbers stay tied to group numbers.
                            i += 1;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
            finally
            {
                sGroupColorFile = null;
                strTemp = null;
                if (fsGroupColors != null)
                {
                    fsGroupColors.Close();
                    fsGroupColors.Dispose();
                    fsGroupColors = null;
                }
            }
            // The array is returned even after a logged exception and holds whatever colours were
            // read before it.
            return groupColors;
        }

        /// <summary>
        /// Writes each colour as one ARGB integer per line, in array order, which LoadGroupColors
        /// reads back by line position.
        /// </summary>
        private void SaveGroupColors(string dir, Color[] groupColors)
        {
            System.IO.StreamWriter fsGroupColors = null;
            string sGroupColorFile = null;
            
            try
            {
                sGroupColorFile = System.IO.Path.Combine(dir, "GroupColors");
                // The writer is created with append set to false before the array is checked. A
                // null or empty array therefore still replaces the file with an empty one.
                fsGroupColors = new System.IO.StreamWriter(sGroupColorFile, false);
                if (groupColors is not null && groupColors.Length > 0)
                {
                    int loopTo = groupColors.Length - 1;
                    checked
                    {
                        // Index i of the array becomes line i, which is group i when
                        // LoadGroupColors reads the file.
                        for (int i = 0; i <= loopTo; i++)
                            fsGroupColors.WriteLine(groupColors[i].ToArgb());
                    }
                }
                // Closed in Finally
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
            finally
            {
                sGroupColorFile = null;
                if (fsGroupColors != null)
                {
                    fsGroupColors.Close();
                    fsGroupColors.Dispose();
                    fsGroupColors = null;
                }
            }
        }

        /// <summary>
        /// Fills dt with the images of group groupNr under dir, putting the symbol of row i and
        /// column j into cell [i][j]. The table is cleared first, so cells without a file end up
        /// null. With pngOnly set, WMF and BMP files are skipped.
        /// </summary>
        private void loadSymbols(int groupNr, string dir, System.Data.DataTable dt, bool pngOnly)
        {
            string sDirGroup = null;
            string filename = null;
            
            try
            {
                if (dt != null)
                {
                    // When fewer than nine columns exist, Image columns are added up to index 9,
                    // which leaves ten columns.
                    if (dt.Columns.Count < 9)
                    {
                        int i = dt.Columns.Count;
                        checked
                        {
                            for (; i <= 9; i++)
                                dt.Columns.Add("Column_" + Conversions.ToString(i), typeof(Image));
                        }
                    }

                    // Rows are padded in the same way, giving the 10×10 layout that the loops
                    // below address.
                    if (dt.Rows.Count < 9)
                    {
                        int i = dt.Rows.Count;
                        checked
                        {
                            for (; i <= 9; i++)
                                dt.Rows.Add(dt.NewRow());
                        }
                    }

                    // Every cell is set to null before loading. Images from a previously shown
                    // group therefore disappear when the new group has no file at that position.
                    int loopTo = dt.Columns.Count - 1;
                    int i__TempColumn = 0;
                    checked
                    {
                        for (i__TempColumn = 0; i__TempColumn <= loopTo; i__TempColumn++)
                        {
                            int loopTo1 = dt.Rows.Count - 1;
                            int i__TempRow = 0;
                            for (i__TempRow = 0; i__TempRow <= loopTo1; i__TempRow++)
                                dt.Rows[i__TempRow][i__TempColumn] = null;
                        }
                    }

                    if (dir is not null && string.Compare(dir, string.Empty) != 0)
                    {
                        // A missing group folder leaves the table cleared and empty.
                        sDirGroup = System.IO.Path.Combine(dir, Strings.Format(groupNr, "00"));
                        if (System.IO.Directory.Exists(sDirGroup))
                        {
                            checked
                            {
                                int i = 0;
                                do
                                {
                                    int j = 0;
                                    do
                                    {
                                        // The file name is the row digit followed by the column
                                        // digit, so row 3 and column 7 read "<group>\37". This
                                        // matches the row*10+column index that copySymbols formats
                                        // with "00".
                                        filename = System.IO.Path.Combine(sDirGroup, i.ToString() + j.ToString());
                                        // The first existing extension wins, in the order wmf,
                                        // bmp, png, gif. If none exists, the name has no
                                        // extension, loadSymbol finds no file, and the cell stays
                                        // null.
                                        if (!pngOnly && System.IO.File.Exists(filename + ".wmf"))
                                        {
                                            filename = filename + ".wmf";
                                        }
                                        else if (!pngOnly && System.IO.File.Exists(filename + ".bmp"))
                                        {
                                            filename = filename + ".bmp";
                                        }
                                        else if (System.IO.File.Exists(filename + ".png"))
                                        {
                                            filename = filename + ".png";
                                        }
                                        else if (System.IO.File.Exists(filename + ".gif"))
                                        {
                                            filename = filename + ".gif";
                                        }

                                        // The symbol is loaded for all 100 positions, one call
                                        // each.
                                        loadSymbol(filename, i, j, dt);
                                        j += 1;
                                    }
                                    while (j <= 9);
                                    i += 1;
                                }
                                while (i <= 9);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
            finally
            {
                sDirGroup = null;
                filename = null;
            }
        }

        /// <summary>
        /// Loads one image file into dt[rowNr][colNr] and stores its path in Image.Tag. GIF images
        /// are converted to a bitmap and stamped with a text marker. A missing file leaves the cell
        /// unchanged, and a failed load is discarded without a message.
        /// </summary>
        private void loadSymbol(string filename, int rowNr, int colNr, System.Data.DataTable dt)
        {
            System.IO.FileStream fs = null;
            Image img = default;
            
            if (System.IO.File.Exists(filename))
            {
                try
                {
                    fs = new System.IO.FileStream(filename, System.IO.FileMode.Open, System.IO.FileAccess.Read);
                    // The file is copied into a memory stream so the file handle can be closed in
                    // finally. Image.FromStream needs its stream for the life of the image, so the
                    // memory stream is left open.
                    var ms = new System.IO.MemoryStream();
                    fs.CopyTo(ms);
                    // The position is rewound after CopyTo, which leaves it at the end. Otherwise
                    // FromStream would read nothing.
                    ms.Position = 0;
                    img = Image.FromStream(ms);
                    // The Tag carries the source path for code that later reads it from the cell.
                    img.Tag = filename;
                    string extension = System.IO.Path.GetExtension(filename);
                    if (string.Compare(extension, ".gif", true) == 0)
                    {
                        // The GIF is copied to a Bitmap so it can be drawn on, the original image
                        // is disposed, and the Tag is set again on the copy.
                        var bmp = new Bitmap(img);
                        bmp.Tag = filename;
                        img.Dispose();
                        img = bmp;
                        var g = Graphics.FromImage(img);
                        int w = img.Width;
                        int h = img.Height;
                        // The font height in pixels is one third of the image width, rounded. A
                        // 60-pixel-wide GIF gets a 20-pixel font, and a 50-pixel one gets 17.
                        int s = checked((int)Math.Round(w / 3d));
                        g.DrawString("G.I.F.", new Font(FontFamily.GenericSerif, s, FontStyle.Italic, GraphicsUnit.Pixel), Brushes.Black, 0f, 0f);
                        g.Dispose();
                    }

                    // The cell is assigned only after a successful load. An exception above leaves
                    // the cell as it was.
                    dt.Rows[rowNr][colNr] = img;
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    ProjectData.ClearProjectError();
                }
                finally
                {
                    // Clearing the local does not dispose the image, which now belongs to the
                    // table cell.
                    img = null;
                    if (fs != null)
                    {
                        fs.Close();
                        fs.Dispose();
                        fs = null;
                    }
                }
            }
        }

        /// <summary>
        /// Sizes the grid cells so that ten fit into the shorter side of the grid, with a minimum
        /// of 10 pixels, and stores the result in _cellSize.
        /// </summary>
        private void setCellSize(DragDropDataGridView dgv)
        {
            try
            {
                if (dgv is not null && !dgv.IsDisposed)
                {
                    // The shorter side is used so that the 10×10 symbol grid fits in both
                    // directions.
                    int s = Math.Min(dgv.Width, dgv.Height);
                    checked
                    {
                        // For example, a 435×600 grid gives floor(435/10) = 43, while an 80-pixel
                        // side gives 8, which is raised to 10.
                        int cs = Math.Max((int)Math.Round(Math.Floor(s / 10d)), 10);
                        _cellSize = cs;
                        dgv.setCellSize(cs);
                    }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Copies the symbols dragged from srcDGV into the current group of tarDGV. The block of
        /// dragged cells is anchored at the drop cell, and its relative layout is kept. Each copied
        /// file is then loaded into the target table, so the grid shows it without a full reload.
        /// </summary>
        private void copySymbols(DragDropDataGridView srcDGV, DragDropDataGridView tarDGV, int dropColumnIndex, int dropRowIndex)
        {
            string dir = null;
            System.Data.DataTable dt = null;
            frmDeleteDialog dlg = null;
            string sourceDir = null;
            string saveFileName = null;
            string sourceFileName = null;
            string targetFileName = null;
            bool overwrite = false;
            
            try
            {
                if (srcDGV != null && tarDGV != null)
                {
                    // dragDropCells holds the dragged cells as column (X) and row (Y) positions in
                    // the source grid.
                    var dragGrid = srcDGV.dragDropCells;
                    if (dragGrid != null && dragGrid.Count > 0)
                    {
                        // Ziel-Verzeichnis ermitteln
                        int gr;
                        // The target folder and table are chosen by the target grid's name.
                        // "dgvProjectSymbols" uses the project symbol path and table, and
                        // "dgvCALLAROSymbols" uses the CALLARO ones. Both add the grid's current
                        // group.
                        if (string.Compare(tarDGV.Name, "dgvProjectSymbols", true) == 0)
                        {
                            // ProjectSymbols
                            gr = tarDGV.CurrentGroup;
                            dir = System.IO.Path.Combine(_projectSymbolPath, Strings.Format(gr, "00"));
                            dt = _dtProjectSymbols;
                        }
                        else if (string.Compare(tarDGV.Name, "dgvCALLAROSymbols", true) == 0)
                        {
                            // CALLAROSymbols
                            gr = tarDGV.CurrentGroup;
                            dir = System.IO.Path.Combine(_callaroSymbolPath, Strings.Format(gr, "00"));
                            dt = _dtCALLAROSymbols;
                        }

                        // Quell-Verzeichnis
                        if (string.Compare(srcDGV.Name, "dgvProjectSymbols", true) == 0)
                        {
                            // ProjectSymbols
                            sourceDir = _projectSymbolPath;
                        }
                        else if (string.Compare(srcDGV.Name, "dgvCALLAROSymbols", true) == 0)
                        {
                            // CALLAROSymbols
                            sourceDir = _callaroSymbolPath;
                        }

                        // Min/Max finden
                        int minCol = int.MaxValue;
                        int minRow = int.MaxValue;
                        int maxCol = int.MinValue;
                        int maxRow = int.MinValue;
                        // Finds the top-left cell of the dragged block. Each cell's offset from
                        // that corner is added to the drop position below.
                        foreach (var item in dragGrid)
                        {
                            minCol = Math.Min(minCol, item.X);
                            minRow = Math.Min(minRow, item.Y);
                            maxCol = Math.Max(maxCol, item.X);
                            maxRow = Math.Max(maxRow, item.Y);
                        }

                        // The target group folder is created when it is missing. If creating it
                        // fails, the folder-exists check below skips the whole copy.
                        if (!System.IO.Directory.Exists(dir))
                        {
                            try
                            {
                                System.IO.Directory.CreateDirectory(dir);
                            }
                            catch (Exception ex)
                            {
                                GlobalFile.WriteToErrorLog(ex.ToString());
                            }
                        }

                        if (System.IO.Directory.Exists(dir))
                        {
                            // The first pass only checks whether any target position already holds
                            // a file. For example, cells (2,1), (3,1) and (2,2) dropped on column
                            // 5, row 4 target (5,4), (6,4) and (5,5), which are indices 45, 46 and
                            // 55.
                            foreach (var item in dragGrid)
                            {
                                // Ziel-Zelle bestimmen
                                int targetColIndex = checked(dropColumnIndex + (item.X - minCol));
                                int targetRowIndex = checked(dropRowIndex + (item.Y - minRow));
                                int targetSymbolIndex = checked(targetRowIndex * 10 + targetColIndex);

                                // Prüfung auf vorhandene Datei
                                saveFileName = System.IO.Path.Combine(dir, Strings.Format(targetSymbolIndex, "00"));
                                // All four extensions are checked, because a position may hold its
                                // symbol in any of these formats.
                                if (System.IO.File.Exists(saveFileName + ".wmf") || System.IO.File.Exists(saveFileName + ".bmp") || System.IO.File.Exists(saveFileName + ".png") || System.IO.File.Exists(saveFileName + ".gif"))
                                {
                                    overwrite = true;
                                    // One existing file is enough to ask the user, so the loop
                                    // stops at the first match.
                                    break;
                                }
                            }

                            DialogResult res;
                            if (overwrite)
                            {
                                // The dialog appears only when existing files would be replaced
                                // and the overwrite confirmation setting is on. In every other
                                // case the copy counts as confirmed.
                                if (GlobalFile.ConfirmOverwriteSymbols)
                                {
                                    dlg = new frmDeleteDialog(GlobalFile.Language.GetString("*confirmOverwriteSymbol"), DeleteMode.Symbols, GlobalFile.Language.GetString("*confirmOverwriteSymbol"));
                                    res = dlg.ShowDialog();
                                }
                                else
                                {
                                    res = DialogResult.Yes;
                                }
                            }
                            else
                            {
                                res = DialogResult.Yes;
                            }

                            // The second pass does the copying. The target positions are computed
                            // again with the same formula as in the first pass.
                            foreach (var item in dragGrid)
                            {
                                // Ziel-Zelle bestimmen
                                int targetColIndex = checked(dropColumnIndex + (item.X - minCol));
                                int targetRowIndex = checked(dropRowIndex + (item.Y - minRow));
                                int targetSymbolIndex = checked(targetRowIndex * 10 + targetColIndex);
                                // The source index is the dragged cell's own row*10+column in the
                                // source group, DragDropGroup.
                                int sourceSymbolIndex = checked(item.Y * 10 + item.X);

                                // Einfügung nur im Rahmen der Symboltabelle zulässig
                                if (targetColIndex >= 0 && targetColIndex < dt.Columns.Count && targetRowIndex >= 0 && targetRowIndex < dt.Rows.Count)
                                {
                                    try
                                    {
                                        int sourceGroup = srcDGV.DragDropGroup;
                                        sourceFileName = System.IO.Path.Combine(sourceDir, Strings.Format(sourceGroup, "00") + System.IO.Path.DirectorySeparatorChar + Strings.Format(sourceSymbolIndex, "00"));
                                        // The source format is picked in the order wmf, bmp, png,
                                        // gif. If none exists, the name keeps no extension and the
                                        // existence check below skips the cell.
                                        if (System.IO.File.Exists(sourceFileName + ".wmf"))
                                        {
                                            sourceFileName = sourceFileName + ".wmf";
                                        }
                                        else if (System.IO.File.Exists(sourceFileName + ".bmp"))
                                        {
                                            sourceFileName = sourceFileName + ".bmp";
                                        }
                                        else if (System.IO.File.Exists(sourceFileName + ".png"))
                                        {
                                            sourceFileName = sourceFileName + ".png";
                                        }
                                        else if (System.IO.File.Exists(sourceFileName + ".gif"))
                                        {
                                            sourceFileName = sourceFileName + ".gif";
                                        }

                                        if (System.IO.File.Exists(sourceFileName))
                                        {
                                            // When the user did not confirm, positions that are
                                            // still empty are filled and occupied ones are left as
                                            // they are.
                                            if (res == DialogResult.Yes || (!System.IO.File.Exists(System.IO.Path.Combine(dir, Strings.Format(targetSymbolIndex, "00") + ".wmf")) && !System.IO.File.Exists(System.IO.Path.Combine(dir, Strings.Format(targetSymbolIndex, "00") + ".bmp")) && !System.IO.File.Exists(System.IO.Path.Combine(dir, Strings.Format(targetSymbolIndex, "00") + ".png"))) && !System.IO.File.Exists(System.IO.Path.Combine(dir, Strings.Format(targetSymbolIndex, "00") + ".gif")))
                                            {
                                                // Existing files at the target index are deleted
                                                // first, so only the newly copied format remains at
                                                // that position.
                                                deleteSymbol(System.IO.Path.Combine(dir, Strings.Format(targetSymbolIndex, "00")));
                                                // PNG is the default target format. PNG and GIF
                                                // sources are copied byte for byte, and WMF and BMP
                                                // sources go through convertImage to produce a PNG.
                                                targetFileName = System.IO.Path.Combine(dir, Strings.Format(targetSymbolIndex, "00") + ".png");
                                                var fileInfo = new System.IO.FileInfo(sourceFileName);
                                                if (string.Compare(fileInfo.Extension, ".png", true) == 0)
                                                {
                                                    fileInfo.CopyTo(targetFileName, true);
                                                }
                                                else if (string.Compare(fileInfo.Extension, ".gif", true) == 0)
                                                {
                                                    targetFileName = System.IO.Path.Combine(dir, Strings.Format(targetSymbolIndex, "00") + ".gif");
                                                    fileInfo.CopyTo(targetFileName, true);
                                                }
                                                else
                                                {
                                                    convertImage(sourceFileName, targetFileName);
                                                }

                                                // The cell is refreshed only when the target file
                                                // now exists. A failed conversion therefore leaves
                                                // the grid cell as it was.
                                                if (System.IO.File.Exists(targetFileName))
                                                {
                                                    loadSymbol(targetFileName, targetRowIndex, targetColIndex, dt);
                                                }
                                            }
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        // A failure on one symbol is logged, and the loop carries
                                        // on with the remaining dragged cells.
                                        GlobalFile.WriteToErrorLog(ex.ToString());
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
            finally
            {
                dir = null;
                dt = null;
                sourceDir = null;
                saveFileName = null;
                sourceFileName = null;
                targetFileName = null;
                // The confirmation dialog is created only when overwriting was asked about, and it
                // is disposed here after the copy finishes.
                if (dlg != null)
                {
                    dlg.Dispose();
                    dlg = null;
                }
            }
        }
    }
}
