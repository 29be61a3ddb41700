using Microsoft.VisualBasic;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using System.IO;

namespace ValvoTra
{
    /// <summary>
    /// contains a list of recent opend projects
    /// </summary>
    public class RecentProjectList
    {
        /// <summary>
        /// Each entry's Nr is its sort key, and after ReOrder the list order follows Nr ascending,
        /// so index 0 is the top menu entry.
        /// </summary>
        List<RecentProject> _prjList;
        const int _maxCount = 10;



        public RecentProjectList()
        {
            _prjList = new List<RecentProject>();
        }

        /// <summary>
        /// adds a project at the first position of the recent projects list
        /// limits number of items to "maxCount"
        /// executes ReOrder
        /// </summary>
        /// <param name="prj"></param>
        public void add(RecentProject prj)
        {
            if (!_prjList.Contains(prj))
            {
                // When the list is full, the last entry, which has the highest Nr and so is the
                // oldest, is dropped before the new one is added, keeping at most 10 entries.
                if (_prjList.Count == _maxCount)
                {
                    int nr = _prjList.Count - 1;
                    var prj2 = _prjList[nr];
                    _prjList.Remove(prj2);
                }

                // Existing entries are renumbered from 1 so the new entry, given Nr 0, sorts to
                // the front.
                for (int i = 0; i <= _prjList.Count - 1; i++)
                {
                    _prjList[i].Nr = i + 1;
                }

                prj.Nr = 0;
                _prjList.Add(prj);
                ReOrder();
            }
        }


        public void remove(RecentProject prj)
        {
            if (_prjList.Contains(prj))
            {
                _prjList.Remove(prj);
            }
            // After a removal the entries are renumbered 0..Count-1 so Nr stays equal to the list
            // position.
            for (int i = 0; i <= _prjList.Count - 1; i++)
            {
                _prjList[i].Nr = i;
            }
            ReOrder();
        }

        /// <summary>
        /// get specified project
        /// </summary>
        /// <param name="prjFileName"></param>
        /// <returns></returns>
        public RecentProject getProject(string prjFileName)
        {
            foreach (var prj in _prjList)
            {
                if (prj.fileName == prjFileName)
                {
                    return prj;
                }
            }
            return null;
        }

        /// <summary>
        /// number of projects in list
        /// </summary>
        public int Count
        {
            get
            {
                return _prjList.Count;
            }
        }

        /// <summary>
        /// the specified project is move to first position (position 0 in RecentProject list)
        /// this project will be shows as the first item in 
        /// the menu-list of recent projects
        /// </summary>
        /// <param name="prjFileName"></param>
        public void MoveToTop(string prjFileName)
        {
            // An unknown file name leaves the list unchanged.
            var prj = this.getProject(prjFileName);
            if (prj is not null)
            {
                // Same scheme as add: the others become 1..n and this entry becomes 0, so ReOrder
                // moves it to the top.
                prj.Nr = 0;
                _prjList.Remove(prj);
                for (int i = 0; i <= _prjList.Count - 1; i++)
                {
                    _prjList[i].Nr = i + 1;
                }
                _prjList.Add(prj);
                ReOrder();
            }
        }

        /// <summary>
        /// updates the submenu of recent projects
        /// </summary>
        /// <param name="mnu"></param>
        public void UpdateListInMenu(ref ToolStripMenuItem mnu)
        {
            var items = new List<ToolStripItem>();
            // Recent-project entries are recognised by a leading digit in their text, as written
            // below as "1 - path". Any other menu item whose text starts with a digit is removed
            // too, and an empty Text would throw here.
            foreach (ToolStripItem menu in mnu.DropDownItems)
            {
                if (menu is ToolStripMenuItem)
                {
                    var item = menu as ToolStripMenuItem;
                    if (char.IsNumber(item.Text[0]))
                    {
                        items.Add(item);
                    }
                }
                else if (menu is ToolStripSeparator)
                {
                    if (menu.Name == "tlsRecentProjects")
                    {
                        items.Add(menu);
                    }
                }
            }

            // Items are removed after the scan because the collection cannot be changed while it
            // is enumerated.
            foreach (var xx in items)
            {
                try
                {
                    mnu.DropDownItems.Remove(xx);
                }
                catch (Exception ex)
                {
                    // sets exception - try - catch to overcome an exception if
                    // a item is  missing 
                }
            }

            items = null;



            // Entries are inserted before the last menu item, so that item always stays at the
            // bottom. The loop uses GlobalFile.recentProjects.Count but indexes this list, so both
            // must be the same instance.
            for (int i = 0; i <= GlobalFile.recentProjects.Count - 1; i++)
            {
                mnu.DropDownItems.Insert(mnu.DropDownItems.Count - 1, new ToolStripMenuItem(i + 1 + " - " + _prjList[i].ToString()));
            }

            if (GlobalFile.recentProjects.Count >= 1)
            {
                var tlsSep = new ToolStripSeparator();
                tlsSep.Name = "tlsRecentProjects";
                mnu.DropDownItems.Insert(mnu.DropDownItems.Count - 1, tlsSep);
            }
        }


        /// <summary>
        /// access specified entry (position in list) 
        /// </summary>
        /// <param name="index"></param>
        /// <returns></returns>
        [System.Runtime.CompilerServices.IndexerName("Items")]
        public RecentProject this[int index]
        {
            get
            {
                // Out-of-range indexes return null instead of throwing.
                if (index < _prjList.Count && index >= 0)
                {
                    return _prjList[index];
                }
                else
                {
                    return null;
                }
            }
        }


        /// <summary>
        /// orders the project list 
        /// </summary>
        private void ReOrder()
        {
            _prjList.Sort(new RecentProjectComparer());
        }

        /// <summary>
        /// checks if the specified prject is already in the list
        /// </summary>
        /// <param name="prjFileName"></param>
        /// <returns></returns>
        public bool Contains(string prjFileName)
        {
            foreach (var prj in _prjList)
            {
                if (prj.fileName == prjFileName)
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// saves the project list as XML !!
        /// </summary>
        public void SaveAsXML()
        {
            // Other settings in the file are kept; only the recent_Projects node is replaced.
            string strFile = System.IO.Path.Combine(GlobalFile.SysPath, "VSettings.xml");
            try
            {
                XmlDocument xDoc = new XmlDocument();

                XmlNode xMain = null;
                XmlNode xPrjList = null;
                XmlNode xPRJ = null;

                if (System.IO.File.Exists(strFile) == true)
                {
                    xDoc.Load(strFile);

                    XmlElement xEle = xDoc["ValvoTra_Settings"];
                    // If the file exists but has no ValvoTra_Settings root, xMain stays null and
                    // the first append throws, so this is reported as an unknown error.
                    if (xEle is not null)
                    {
                        xMain = xEle["recent_Projects"];
                        if (xMain is null)
                        {
                            xMain = xEle.AppendChild(xDoc.CreateElement("recent_Projects"));
                        }
                        else
                        {
                            xMain.RemoveAll();
                        }
                    }
                }
                else
                {
                    xPrjList = xDoc.AppendChild(xDoc.CreateElement("ValvoTra_Settings"));
                    xMain = xPrjList.AppendChild(xDoc.CreateElement("recent_Projects"));
                }

                for (int i = 0; i <= _prjList.Count - 1; i++)
                {
                    RecentProject xProject = _prjList[i];
                    if (xProject is not null)
                    {
                        // The Nr is encoded in the element name, e.g. Prj_3, and read back from it
                        // by loadFromXML. Open pictures are written as empty child elements such
                        // as Pic_12.
                        xPRJ = xDoc.CreateElement("Prj_" + xProject.Nr);
                        // Fields are joined with '#', so a name or path containing '#' shifts the
                        // fields when the file is read back.
                        xPRJ.InnerText = xProject.Name + "#" + xProject.Path + "#" + xProject.fileName + "#" + xProject.ActivePicture;

                        for (int j = 0; j <= xProject.openPictures.Count - 1; j++)
                        {
                            xPRJ.AppendChild(xDoc.CreateElement("Pic_" + xProject.openPictures[j]));
                        }
                        xMain.AppendChild(xPRJ);
                    }
                }

                xDoc.Save(strFile);
            }
            catch (UnauthorizedAccessException ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(GlobalFile.Language.GetString("*AccessErrorSettings"), MsgBoxStyle.Exclamation, null);
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(GlobalFile.Language.GetString("*UnknownErrorSettings"), MsgBoxStyle.Exclamation, null);
            }
        }

        /// <summary>
        /// load the recent project list from xml
        /// </summary>
        public void loadFromXML()
        {
            string strFile;
            // The path is built by hand here, while SaveAsXML uses Path.Combine; both give the
            // same file.
            if (GlobalFile.SysPath.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) == true)
            {
                strFile = GlobalFile.SysPath + "VSettings.xml";
            }
            else
            {
                strFile = GlobalFile.SysPath + @"\VSettings.xml";
            }

            try
            {
                if (System.IO.File.Exists(strFile) == true)
                {
                    /* read XML file */
                    using XmlReader readerSettings = System.Xml.XmlReader.Create(strFile, new XmlReaderSettings()
                    {
                        ProhibitDtd = true,
                        ValidationType = ValidationType.None
                    });
                    XmlDocument xDoc = new XmlDocument();
                    xDoc.Load(readerSettings);

                    XmlElement xEle = xDoc["ValvoTra_Settings"];
                    if (xEle is not null)
                    {
                        if (xEle["recent_Projects"] is not null)
                        {
                            foreach (XmlNode xNode in xEle["recent_Projects"].ChildNodes)
                            {

                                string xStr = xNode.InnerText;
                                string[] first = xStr.Split('#');
                                // The text is split as Name#Path#fileName#ActivePicture. Fewer
                                // than three parts throws, and the outer catch only logs it, so
                                // the remaining entries are not loaded.
                                RecentProject prj = new RecentProject(first[2], first[1], first[0]);

                                if (first.Length >= 4) 
                                {
                                    if (int.TryParse(first[3], out int act))
                                        prj.ActivePicture = act;
                                }

                                // Conversion.Val reads the leading number after the first '_',
                                // e.g. "Prj_3" gives 3. Entries are appended as stored and are not
                                // re-sorted here.
                                prj.Nr = (int)System.Math.Round(Conversion.Val(xNode.Name.Substring(xNode.Name.IndexOf("_") + 1)));

                                foreach (XmlNode xx in xNode.ChildNodes)
                                {
                                    prj.addPicture((int)System.Math.Round(Conversion.Val(xx.Name.Substring(xx.Name.IndexOf("_") + 1))));
                                }
                                _prjList.Add(prj);
                            }
                        }
                        readerSettings.Close();
                    }
                   
                }
            }
            catch (UnauthorizedAccessException ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }

        }
    }


    /// <summary>
    /// One entry of the recent list: project file, path, name, the numbers of its open pictures and
    /// the active picture.
    /// </summary>
    public class RecentProject
    {
        string _fileName;
        string _path;
        string _name;
        List<int> _openPictures;
        int _nr;    // this is the position in the list (position in recent project menu)  nr==0 is placed on first position
        int _activePicture;

        /// <summary>
        /// the path/filename of the project
        /// </summary>
        /// <param name="fileName"></param>
        public RecentProject(string fileName, string path, string prjName)
        {
            _openPictures = new List<int>();
            _path = path;
            _name = prjName;
            _fileName = fileName;
        }

        /// <summary>
        /// adds the picture with the specified number prj. list
        /// </summary>
        /// <param name="picNr"></param>
        public void addPicture(int picNr)
        {
            // Picture numbers are kept unique.
            if (!_openPictures.Contains(picNr))
            {
                _openPictures.Add(picNr);
            }
        }

        /// <summary>
        /// removes the specified picture from the prj-list
        /// </summary>
        /// <param name="picNr"></param>
        public void removePicture(int picNr)
        {
            if (_openPictures.Contains(picNr))
            {
                _openPictures.Remove(picNr);
            }
        }

        /// <summary>
        /// removes all picture-numbers stored
        /// </summary>
        public void ClearPictures()
        {
            _openPictures.Clear();
        }

        /// <summary>
        /// returns the path only (!!)
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            return _path;
        }


        /// <summary>
        /// the position in the project list (position in recent project menu)
        /// the lower this number, the upper  the position in the menu list
        /// </summary>
        public int Nr
        {
            get
            {
                return _nr;
            }
            set
            {
                _nr = value;
            }
        }

        public string fileName
        {
            get
            {
                return _fileName;
            }
        }

        public string Name
        {
            get
            {
                return _name;
            }
        }

        public string Path
        {
            get
            {
                return _path;
            }
        }

        /// <summary>
        /// list of pictures that are open in the specified project
        /// </summary>
        public List<int> openPictures
        {
            get
            {
                return _openPictures;
            }
        }

        public int ActivePicture
        {
            get
            {
                return _activePicture;
            }
            set
            {
                _activePicture = value;
            }
        }
    }

    /// <summary>
    /// used to sort the RecentProjectList 
    /// </summary>
    public class RecentProjectComparer : System.Collections.Generic.IComparer<RecentProject>
    {
        public RecentProjectComparer()
        {
        }

        /// <summary>
        /// Orders entries by Nr ascending; equal Nr values compare as equal, and List.Sort does not
        /// keep their order.
        /// </summary>
        public int Compare(RecentProject prj1, RecentProject prj2)
        {
            if (prj1.Nr < prj2.Nr)
            {
                return -1;
            }
            else if (prj1.Nr == prj2.Nr)
            {
                return 0;
            }
            else
            {
                return 1;
            }
        }
    }
}
