using System;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public partial class frmSendToDevice : Form
    {
        private void btnStop_Click(object sender, EventArgs e)
        {
            try
            {
                if (Interaction.MsgBox(GlobalFile.Language.GetString("*frmsendToDevice_CancelQuestion"), MsgBoxStyle.Question | MsgBoxStyle.YesNo) == MsgBoxResult.Yes & (_thr != null))
                {
                    if (_thr.IsAlive)
                        _thr.Abort();
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception exs = ex;
                GlobalFile.WriteToErrorLog(exs.ToString());
                ProjectData.ClearProjectError();
            }

        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void btnCompareProject_Click(object sender, EventArgs e)
        {
            frmSaveDialog frmCloseR;
            frmCompareProject dialog;
            MsgBoxResult tmpResult;

            GlobalFile.CheckForUncompiledScripts();

            if (GlobalFile.ChangeFlag())
            {
                frmCloseR = new frmSaveDialog(GlobalFile.glbProject.Path, 0);
                frmCloseR.ShowDialog();
                tmpResult = (MsgBoxResult)frmCloseR.DialogResult;
                frmCloseR.Dispose();
                frmCloseR = null;
                Application.DoEvents();
                if (tmpResult == MsgBoxResult.Yes)
                {
                    GlobalFile.SaveProject(ref GlobalFile.glbProject);
                    GlobalFile.SaveProjectDotNet(GlobalFile.glbProject, false);
                }
                else if (tmpResult == MsgBoxResult.Cancel)
                    return;
            }

            if (_filelist == null)
            {
                CompareProject();
            }
            if (_filelist != null && _filelist.Count > 0)
            {
                dialog = new frmCompareProject(_filelist);
                dialog.ShowDialog();
                dialog.Dispose();
                dialog = null;
            }
            else if (_filelist != null && _filelist.Count == 0)
                Interaction.MsgBox(GlobalFile.Language.GetString("*sendToDevice_noFileDiff"), MsgBoxStyle.Information);
        }

        private void CompareProject()
        {
            System.Net.FtpWebRequest wRequest = null;
            char[] trimspace = null;
            string connectString = null;
            string localPath1 = null;
            string localPath2 = null;
            int retry;

            LockButtons();

            //IP-Adresse und Bridge-Nummer zusammensetzen
            _ftpIP = GetFTPAddress();
            _ftpUser = cmbFTP_User.Text;
            _ftpPwd = TextBox_FTP_PASS.Text;

            if (!Int16.TryParse(cmbFTP_Port.Text, out _ftpPort))
            {
                _ftpPort = 21;
            }

            try
            {
                connectString = "ftp://" + _ftpIP.TrimEnd(trimspace) + ":" + _ftpPort.ToString() + "";

                _notification = GlobalFile.Language.GetString("*frmSendToDevice_EstablishingConnection") + " " + _ftpIP;
                OnThreadSetOutput();
                for (retry = 0; retry <= 2; retry++)
                {
                    if (CheckConnection(ref wRequest, connectString))
                    {
                        //Statusausgabe auf grün
                        _notificationStatus = TransmissionStatus.TransmissionStatus_OK;
                        OnThreadSetStatus();

                        //XML-DateiInfo-Download
                        trimspace = new[] { '/', '\\', ' ', '\0' };

                        connectString = "ftp://" + _ftpIP.TrimEnd(trimspace) + ":" + _ftpPort.ToString() + "/" + "calrozo/" + GlobalFile.glbProject.Projectname + "/FileInfo.xml";
                        localPath1 = System.IO.Path.Combine(GlobalFile.glbProject.Path, "FileInfo.xml");
                        localPath2 = System.IO.Path.Combine(GlobalFile.glbProject.Path, "RemoteFileInfo.xml");

                        GenerateFileInfo();

                        //XML-Dateiinfo holen
                        GetRemoteProjectInfo(ref wRequest, connectString, localPath2, false);

                        if (!System.IO.File.Exists(localPath2))
                        {
                            Interaction.MsgBox(GlobalFile.Language.GetString("*frmSendToDevice_ProjectNotFound"), MsgBoxStyle.Information);
                        }
                        else // ComparFiles
                        {
                            CompareXMLFiles(localPath1, localPath2, ref _filelist);
                            if (System.IO.File.Exists(localPath2)) // clean up
                            {
                                try
                                {
                                    System.IO.File.Delete(localPath2);
                                }
                                catch (Exception ex)
                                {
                                    ProjectData.SetProjectError(ex);
                                    ProjectData.ClearProjectError();
                                }
                            }
                        }
                        if (System.IO.File.Exists(localPath1) && System.IO.File.Exists(localPath2))
                        {
                            CompareXMLFiles(localPath1, localPath2, ref _filelist);

                            if (System.IO.File.Exists(localPath2)) // clean up
                            {
                                try
                                {
                                    System.IO.File.Delete(localPath2);
                                }
                                catch (Exception ex)
                                {
                                    ProjectData.SetProjectError(ex);
                                    ProjectData.ClearProjectError();
                                }
                            }
                        }
                        break;
                    }

                    //Statusausgabe auf rot
                    _notificationStatus = TransmissionStatus.TransmissionStatus_Failed;
                    OnThreadSetStatus();
                    if (retry >= 2)
                    {
                        break;
                    }

                    System.Threading.Thread.Sleep(1000);
                    _notificationStatus = TransmissionStatus.TransmissionStatus_Warning;
                    OnThreadSetStatus();
                }

            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception exs = ex;
                GlobalFile.WriteToErrorLog("CompareProject():\r\n" + exs.ToString());
                ProjectData.ClearProjectError();
            }
            finally
            {
                wRequest = null;
                trimspace = null;
                connectString = null;
                localPath2 = null;
                trimspace = null;
            }
            UnlockButtons();
        }

        private System.Xml.XmlDocument GetRemoteProjectInfo(ref System.Net.FtpWebRequest wRequest, string connectString, string localPath, bool deleteFile)
        {
            System.Xml.XmlDocument functionReturnValue = null;

            if ((connectString != null) && (!string.Equals(connectString, string.Empty)))
            // Argument checks
            {
                try
                {
                    if (DownloadFileFTP(ref wRequest, connectString, localPath))
                    {
                        functionReturnValue = new System.Xml.XmlDocument();
                        functionReturnValue.Load(localPath);
                        // optional delete downloaded file
                        if (deleteFile)
                        {
                            try
                            {
                                System.IO.File.Delete(localPath);
                            }
                            catch (Exception ex)
                            {
                                //Fehler Datei löschen... unwichtig
                                ProjectData.SetProjectError(ex);
                                ProjectData.ClearProjectError();
                            }
                        }
                    }
                }
                catch (Exception ex)
                {

                    ProjectData.SetProjectError(ex);
                    functionReturnValue = null;
                    ProjectData.ClearProjectError();
                }
            }

            return functionReturnValue;
        }

        private System.Xml.XmlDocument GetRemoteCALROZOInfo(ref System.Net.FtpWebRequest wRequest, string connectString, string localPath, bool deleteFile)
        {
            System.Xml.XmlDocument functionReturnValue = null;

            if ((connectString != null) && (!string.Equals(connectString, string.Empty)))
            // Argument checks
            {
                try
                {
                    if (DownloadFileFTP(ref wRequest, connectString, localPath))
                    {
                        functionReturnValue = new System.Xml.XmlDocument();
                        functionReturnValue.Load(localPath);
                        // optional delete downloaded file
                        if (deleteFile)
                        {
                            try
                            {
                                System.IO.File.Delete(localPath);
                            }
                            catch (Exception ex)
                            {
                                //Fehler Datei löschen... unwichtig
                                ProjectData.SetProjectError(ex);
                                ProjectData.ClearProjectError();
                            }
                        }
                    }
                }
                catch (Exception ex)
                {

                    ProjectData.SetProjectError(ex);
                    functionReturnValue = null;
                    ProjectData.ClearProjectError();
                }
            }

            return functionReturnValue;
        }

        private void LockButtons()
        {
            btnSend.Enabled = false;
            btnClose.Enabled = false;
            tabMethod.Enabled = false;
            grpOptions.Enabled = false;
            btnCompareProject.Enabled = false;
        }

        private void UnlockButtons()
        {
            btnClose.Enabled = true;
            btnSend.Enabled = true;
            tabMethod.Enabled = true;
            grpOptions.Enabled = true;
            btnCompareProject.Enabled = true;
        }

        private void CompareXMLFiles(string path1, string path2, ref System.Collections.Generic.List<FileDiff> diffList)
        {
            System.Xml.XmlDocument xdoc1 = new System.Xml.XmlDocument();
            System.Xml.XmlDocument xdoc2 = new System.Xml.XmlDocument();
            System.Xml.XmlNode nodes1;
            System.Xml.XmlNode nodes2;
            System.Xml.XmlNode node1;
            System.Xml.XmlNode node2;
            System.Xml.XmlNode node;

            string tmpCRC1 = null;
            string tmpCRC2 = null;
            string tmpName1 = null;
            string tmpName2 = null;
            long tmpSize1;
            long tmpSize2;
            bool flag;

            try
            {
                if (diffList != null)
                {
                    diffList.Clear();
                }
                else
                {
                    diffList = new System.Collections.Generic.List<FileDiff>();
                }
                if (path1 != null && path2 != null && System.IO.File.Exists(path1))
                {
                    xdoc1 = new System.Xml.XmlDocument();
                    xdoc2 = new System.Xml.XmlDocument();

                    xdoc1.Load(path1);
                    if (System.IO.File.Exists(path2))
                    {
                        xdoc2.Load(path2);
                    }
                    if (xdoc1.HasChildNodes)
                    {
                        nodes1 = xdoc1.DocumentElement;
                        if (xdoc2.HasChildNodes)
                        {
                            nodes2 = xdoc2.DocumentElement;
                        }
                        else
                        {
                            nodes2 = null;
                        }

                        foreach (System.Xml.XmlNode tempLoopVar_node1 in nodes1.ChildNodes)
                        {
                            node1 = tempLoopVar_node1;
                            node = node1["name"];
                            if (node != null)
                            {
                                tmpName1 = node.InnerText;
                            }
                            node = node1["size"];
                            if ((node == null) || (!long.TryParse(node.InnerText, out tmpSize1)))
                            {
                                tmpSize1 = -1;
                            }

                            node = node1["crc"];
                            if (node != null)
                            {
                                tmpCRC1 = node.InnerText;
                            }
                            else
                            {
                                tmpCRC1 = string.Empty;
                            }

                            if (nodes2 != null)
                            {
                                flag = false;
                                foreach (System.Xml.XmlNode tempLoopVar_node2 in nodes2.ChildNodes)
                                {
                                    node2 = tempLoopVar_node2;
                                    node = node2["name"];
                                    if (node != null)
                                    {
                                        tmpName2 = node.InnerText;
                                        if (string.Compare(tmpName1, tmpName2, true) == 0)
                                        {
                                            node = node2["size"];
                                            if ((node == null) || (!long.TryParse(node.InnerText, out tmpSize2)))
                                            {
                                                tmpSize2 = -1;
                                            }

                                            if ((tmpSize1 != tmpSize2) || (tmpSize1 == -1) || (tmpSize2 == -1))
                                            {
                                                diffList.Add(new FileDiff(tmpName1, tmpSize1, tmpSize2));
                                            }
                                            else
                                            {
                                                node = node2["crc"];
                                                if (node != null)
                                                {
                                                    tmpCRC2 = node.InnerText;
                                                }
                                                else
                                                {
                                                    tmpCRC2 = string.Empty;
                                                }

                                                if ((string.Compare(tmpCRC1, tmpCRC2, true) != 0) || ((string.Equals(tmpCRC1, string.Empty))) || ((string.Equals(tmpCRC2, string.Empty))))
                                                {
                                                    diffList.Add(new FileDiff(tmpName1, tmpSize1, tmpSize2));
                                                }
                                            }

                                            flag = true;
                                            break;
                                        }
                                    }
                                }
                                if (!flag)
                                {
                                    diffList.Add(new FileDiff(tmpName1, tmpSize1, -1));
                                }
                            }
                            else
                            {
                                diffList.Add(new FileDiff(tmpName1, tmpSize1, -1));
                            }
                        }

                        if (nodes2 != null)
                        {
                            if (nodes2.HasChildNodes)
                            {
                                foreach (System.Xml.XmlNode tempLoopVar_node2 in nodes2.ChildNodes)
                                {
                                    node2 = tempLoopVar_node2;
                                    flag = false;
                                    node = node2["name"];
                                    if (node != null)
                                    {
                                        tmpName2 = node.InnerText;
                                        foreach (System.Xml.XmlNode tempLoopVar_node1 in nodes1.ChildNodes)
                                        {
                                            node1 = tempLoopVar_node1;
                                            node = node1["name"];
                                            if (node != null)
                                            {
                                                tmpName1 = node.InnerText;
                                                if (string.Compare(tmpName1, tmpName2, true) == 0)
                                                {
                                                    flag = true;
                                                    break;
                                                }
                                            }
                                        }
                                    }

                                    if (!flag)
                                    {
                                        node = node2["size"];
                                        if ((node == null) || (!long.TryParse(node.InnerText, out tmpSize2)))
                                        {
                                            tmpSize2 = -1;
                                        }
                                        diffList.Add(new FileDiff(tmpName2, -1, tmpSize2));
                                    }
                                }
                            }
                        }
                    }

                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception exs = ex;
                GlobalFile.WriteToErrorLog("ComapareXMLFiles():\r\n" + exs.ToString());
                ProjectData.ClearProjectError();
            }
            finally
            {
                xdoc1 = null;
                xdoc2 = null;
                node1 = null;
                node2 = null;
                nodes1 = null;
                nodes2 = null;
                node = null;
                tmpCRC1 = null;
                tmpCRC2 = null;
            }

        }

        public enum TelnetCommand : int
        {
            StartCALROZO = 0,
            KillCALROZO = 1
        }
    }
}
