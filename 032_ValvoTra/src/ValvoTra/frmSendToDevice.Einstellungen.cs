/*
 * Saves and restores the send-to-device dialog's connection choices and options, handles typing in
 * its three connection combo boxes, and runs the buttons that kill or start CALROZO on the device.
 * The project's FTP user list, port list and encrypted password are stored as UTF-16 text files in
 * the project folder. Tab, radio button and checkbox states go into the SendToDeviceSettings
 * element of VSettings.xml under the system path. loadSettings and saveSettings each call the
 * per-list load or save routines first and then read or rebuild that XML element. The kill and
 * start handlers copy the FTP fields into shared connection fields, choose Telnet or HTTP from the
 * device name and the Windows flag, and report the result through the notification fields.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;

namespace ValvoTra
{
    public partial class frmSendToDevice : global::System.Windows.Forms.Form
    {
        // Statische lokale Variablen der Autovervollständigung: Text vor der letzten Ergänzung (Adresse, Port, Benutzer).
        private string qm = "";
        /// <summary>
        /// Holds the cmbFTP_Port text as it was typed before the last autocompletion; cmbPort_KeyUp
        /// searches the items only when the current text differs from this value.
        /// </summary>
        private string qn = "";
        /// <summary>
        /// Holds the cmbFTP_User text as it was typed before the last autocompletion; cmbUser_KeyUp
        /// searches the items only when the current text differs from this value.
        /// </summary>
        private string qo = "";
        #region SMALL METHODS.LOAD/WRITE SETTINGS

        /// <summary>
        /// Fills cmbFTP_User from the project's FTPUserList file and selects the last item. If the
        /// file is missing, nothing changes. Any exception is written to the error log and shown in
        /// full in a message box, so a failure here does not stop loadSettings.
        /// </summary>
        private void LoadFTPUsers()
        {
            try
            {
                var path = System.IO.Path.Combine(GlobalFile.glbProject.Path, "FTPUserList");

                if (System.IO.File.Exists(path))
                {
                    var stream = new System.IO.FileStream(path, System.IO.FileMode.Open, System.IO.FileAccess.Read);
                    // The size works out to exactly stream.Length, so a 20-byte file gives
                    // byte[20]. An empty file gives an empty array, and the name loop then adds
                    // nothing.
                    var data = new byte[(int)(stream.Length - 1L) + 1];
                    stream.Read(data, 0, data.Length);
                    stream.Close();
                    stream.Dispose();
                    stream = null;
                    // The bytes are decoded as UTF-16 little-endian, the same encoding the save
                    // routines use for their writes.
                    var names = System.Text.Encoding.Unicode.GetString(data);
                    data = null;
                    // Entries are written with "\r\n", so splitting on '\r' leaves a leading '\n'
                    // on every piece after the first. Trim removes it. For example, "a\r\nb\r\n"
                    // splits into "a", "\nb" and "\n", which become "a", "b" and an empty piece
                    // that is skipped.
                    var arr = names.Split('\r');
                    names = null;
                    string cName = null;

                    if (arr != null)
                    {
                        var loopTo = arr.Length - 1;

                        for (int i = 0; i <= loopTo; i++)
                        {
                            var name = arr[i];
                            cName = name.Trim();

                            // Items.Contains compares the strings exactly, so names that differ
                            // only in case, such as "Admin" and "admin", are both kept.
                            if (Operators.CompareString(cName, string.Empty, false) != 0 && !cmbFTP_User.Items.Contains(cName))
                                cmbFTP_User.Items.Add(cName);
                        }
                    }

                    // The entry that was last in the file becomes the selection, which also sets
                    // the box text.
                    if (cmbFTP_User.Items != null && cmbFTP_User.Items.Count > 0)
                        cmbFTP_User.SelectedIndex = cmbFTP_User.Items.Count - 1;

                    cName = null;
                    arr = null;
                }

                path = null;
            }
            catch (Exception ex)
            {
                var excep = ex;
                GlobalFile.WriteToErrorLog(excep.ToString());
                Interaction.MsgBox(excep.ToString(), MsgBoxStyle.OkOnly);
                // Resets the Visual Basic runtime error state after the exception has been
                // reported.
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Rewrites FTPPortList from the current cmbFTP_Port items in list order. FileMode.Create
        /// truncates an existing file, so the file always reflects the list exactly, with one
        /// CRLF-terminated UTF-16 line per port.
        /// </summary>
        private void SaveFTPPorts()
        {
            try
            {
                var path = System.IO.Path.Combine(GlobalFile.glbProject.Path, "FTPPortList");
                var stream = new System.IO.FileStream(path, System.IO.FileMode.Create, System.IO.FileAccess.Write);

                int loopTo = cmbFTP_Port.Items.Count - 1;

                for (int i = 0; i <= loopTo; i++)
                {
                    if (cmbFTP_Port.Items[i] != null)
                    {
                        string text = cmbFTP_Port.Items[i].ToString().Trim();

                        // Null items and items that trim to empty are skipped. This keeps an empty
                        // entry (for example one inserted by cmbPort_LostFocus) out of the file.
                        if (Operators.CompareString(text, string.Empty, false) != 0)
                        {
                            // The item is written untrimmed; LoadFTPPorts trims each entry when it
                            // reads it back.
                            var dataToAdd = System.Text.Encoding.Unicode.GetBytes(cmbFTP_Port.Items[i] + "\r\n");
                            stream.Write(dataToAdd, 0, dataToAdd.Length);
                        }
                    }
                }

                stream.Close();
                stream.Dispose();
                stream = null;
                path = null;
            }
            catch (Exception ex)
            {
                var excep = ex;
                GlobalFile.WriteToErrorLog(excep.ToString());
                Interaction.MsgBox(excep.ToString(), MsgBoxStyle.OkOnly);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Works like LoadFTPUsers but fills cmbFTP_Port, and it falls back to a single "21" entry
        /// when the file exists and the combo box still has no items after reading it.
        /// </summary>
        private void LoadFTPPorts()
        {
            try
            {
                var path = System.IO.Path.Combine(GlobalFile.glbProject.Path, "FTPPortList");

                if (System.IO.File.Exists(path))
                {
                    var stream = new System.IO.FileStream(path, System.IO.FileMode.Open, System.IO.FileAccess.Read);
                    // The buffer length equals the file length, for example 12 bytes for the six
                    // UTF-16 characters of "21\r\n80".
                    var data = new byte[(int)(stream.Length - 1L) + 1];
                    stream.Read(data, 0, data.Length);
                    stream.Close();
                    stream.Dispose();
                    stream = null;
                    var names = System.Text.Encoding.Unicode.GetString(data);
                    data = null;
                    // Splitting on '\r' and then trimming strips the '\n' that follows each CR.
                    // For example, "21\r\n80\r\n" yields "21" and "80".
                    var arr = names.Split('\r');
                    names = null;
                    string cName = null;

                    if (arr != null)
                    {
                        var loopTo = arr.Length - 1;

                        for (int i = 0; i <= loopTo; i++)
                        {
                            var name = arr[i];
                            cName = name.Trim();
                            if (Operators.CompareString(cName, string.Empty, false) != 0 && !cmbFTP_Port.Items.Contains(cName))
                                cmbFTP_Port.Items.Add(cName);
                        }
                    }

                    // The default port is added only inside the file-exists branch. When there is
                    // no FTPPortList file, the combo box keeps whatever items it already had.
                    if (cmbFTP_Port.Items != null && cmbFTP_Port.Items.Count > 0)
                        cmbFTP_Port.SelectedIndex = cmbFTP_Port.Items.Count - 1;
                    else
                    {
                        cmbFTP_Port.Items.Add("21");
                        cmbFTP_Port.SelectedIndex = 0;
                    }

                    cName = null;
                    arr = null;
                }

                path = null;
            }
            catch (Exception ex)
            {
                var excep = ex;
                GlobalFile.WriteToErrorLog(excep.ToString());
                Interaction.MsgBox(excep.ToString(), MsgBoxStyle.OkOnly);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Encrypts the password box text with GlobalFile.EncryptString and stores the resulting
        /// string as UTF-16 in FTPPwd, replacing any earlier content.
        /// </summary>
        private void SaveFTPPwd()
        {
            try
            {
                var path = System.IO.Path.Combine(GlobalFile.glbProject.Path, "FTPPwd");
                var stream = new System.IO.FileStream(path, System.IO.FileMode.Create, System.IO.FileAccess.Write);
                var pwd = GlobalFile.EncryptString(TextBox_FTP_PASS.Text);
                var data = System.Text.Encoding.Unicode.GetBytes(pwd);
                stream.Write(data, 0, data.Length);
                stream.Close();
                stream.Dispose();
                stream = null;
                data = null;
                path = null;
                pwd = null;
            }
            catch (Exception ex)
            {
                var excep = ex;
                GlobalFile.WriteToErrorLog(excep.ToString());
                Interaction.MsgBox(excep.ToString(), MsgBoxStyle.OkOnly);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Restores the password box from FTPPwd by decoding the UTF-16 bytes and passing them
        /// through GlobalFile.DecryptString. A missing or empty file leaves the box text unchanged.
        /// </summary>
        private void LoadFTPPwd()
        {
            try
            {
                var path = System.IO.Path.Combine(GlobalFile.glbProject.Path, "FTPPwd");

                if (System.IO.File.Exists(path))
                {
                    var stream = new System.IO.FileStream(path, System.IO.FileMode.Open, System.IO.FileAccess.Read);
                    var data = new byte[(int)(stream.Length - 1L) + 1];
                    stream.Read(data, 0, data.Length);
                    stream.Close();
                    stream.Dispose();
                    stream = null;
                    var key = System.Text.Encoding.Unicode.GetString(data);

                    // The decryption runs only for non-empty content, so an empty file never
                    // reaches GlobalFile.DecryptString.
                    if (key != null && Operators.CompareString(key, string.Empty, false) != 0)
                        TextBox_FTP_PASS.Text = GlobalFile.DecryptString(key);

                    data = null;
                    key = null;
                }

                path = null;
            }
            catch (Exception ex)
            {
                var excep = ex;
                GlobalFile.WriteToErrorLog(excep.ToString());
                Interaction.MsgBox(excep.ToString(), MsgBoxStyle.OkOnly);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Persists every dialog setting. The four list and password writers run first, outside
        /// this method's try block, and each handles its own errors. Then the SendToDeviceSettings
        /// element of VSettings.xml is rebuilt from the controls and the whole document is saved.
        /// </summary>
        private void saveSettings()
        {
            SaveFTPServers();
            SaveFTPUsers();
            SaveFTPPorts();
            SaveFTPPwd();
            var pathToXML = System.IO.Path.Combine(GlobalFile.SysPath, "VSettings.xml");
            var objXMLDoc = new System.Xml.XmlDocument();

            try
            {
                System.Xml.XmlNode objNode2;

                // There are three cases. If the file has the ValvoTra_Settings root, its
                // SendToDeviceSettings child is reused or appended. If the file lacks that root
                // element, the root and child are appended to the loaded document. If there is no
                // file, both are created in the empty document.
                if (System.IO.File.Exists(pathToXML))
                {
                    objXMLDoc.Load(pathToXML);
                    var settName = objXMLDoc["ValvoTra_Settings"];

                    if (settName != null)
                    {
                        if (settName["SendToDeviceSettings"] != null)
                            objNode2 = settName["SendToDeviceSettings"];
                        else
                            objNode2 = settName.AppendChild((System.Xml.XmlNode)objXMLDoc.CreateElement("SendToDeviceSettings"));
                    }
                    else
                    {
                        var rtn = objXMLDoc.AppendChild((System.Xml.XmlNode)objXMLDoc.CreateElement("ValvoTra_Settings"));
                        objNode2 = rtn.AppendChild((System.Xml.XmlNode)objXMLDoc.CreateElement("SendToDeviceSettings"));
                    }
                }
                else
                {
                    var rtn = objXMLDoc.AppendChild((System.Xml.XmlNode)objXMLDoc.CreateElement("ValvoTra_Settings"));
                    objNode2 = rtn.AppendChild((System.Xml.XmlNode)objXMLDoc.CreateElement("SendToDeviceSettings"));
                }

                if (objNode2 != null)
                {
                    // RemoveAll clears the element's old children and attributes, so values no
                    // longer written do not survive. Other sections under the root are left
                    // untouched.
                    objNode2.RemoveAll();
                    var objNode = objNode2.AppendChild((System.Xml.XmlNode)objXMLDoc.CreateElement("OtherDeviceFolder"));
                    objNode.InnerText = txtOtherFolder.Text;
                    objNode = objNode2.AppendChild((System.Xml.XmlNode)objXMLDoc.CreateElement("lastSelectedOption"));

                    // The value is 0 for rdbAll and 1 for rdbProjectFilesOnly. If neither radio
                    // button is checked, the element stays empty, and loadSettings then reads it
                    // as 0.
                    if (rdbAll.Checked)
                        objNode.InnerText = "0";
                    else if (rdbProjectFilesOnly.Checked)
                        objNode.InnerText = "1";

                    objNode = objNode2.AppendChild((System.Xml.XmlNode)objXMLDoc.CreateElement("FTPOverwrite"));

                    // Checkbox states are stored as 255 for checked and 0 for unchecked.
                    // loadSettings reads them with byte.TryParse and Convert.ToBoolean, which
                    // turns any nonzero byte into true.
                    objNode.InnerText = (ChkOverwrite.Checked ? 255 : 0).ToString();

                    objNode = objNode2.AppendChild((System.Xml.XmlNode)objXMLDoc.CreateElement("StartCALROZO"));

                    objNode.InnerText = (chkStartCALROZO.Checked ? 255 : 0).ToString();

                    objNode = objNode2.AppendChild((System.Xml.XmlNode)objXMLDoc.CreateElement("FTPDeleteOldPrj"));

                    objNode.InnerText = (ChkOldProjects.Checked ? 255 : 0).ToString();

                    objNode = objNode2.AppendChild((System.Xml.XmlNode)objXMLDoc.CreateElement("FTPUserAdministrationFiles"));

                    objNode.InnerText = (chkUserFiles.Checked ? 255 : 0).ToString();

                    objNode = objNode2.AppendChild((System.Xml.XmlNode)objXMLDoc.CreateElement("lastSelectedTab"));

                    // The tab index is stored as a plain integer. It is -1 when no tab is
                    // selected.
                    objNode.InnerText = tabMethod.SelectedIndex.ToString();
                }

                // Save writes the whole document back, creating VSettings.xml if it did not exist.
                objXMLDoc.Save(pathToXML);
            }
            catch (UnauthorizedAccessException ex)
            {
                var excep = ex;
                GlobalFile.WriteToErrorLog(excep.ToString());
                Interaction.MsgBox(GlobalFile.Language.GetString("*AccessErrorSettings"), MsgBoxStyle.Exclamation);
                ProjectData.ClearProjectError();
            }
            catch (Exception ex)
            {
                var excep = ex;
                GlobalFile.WriteToErrorLog(excep.ToString());
                Interaction.MsgBox(GlobalFile.Language.GetString("*UnknownErrorSettings"), MsgBoxStyle.Exclamation);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Restores the dialog from the four list and password readers and from the
        /// SendToDeviceSettings element. Each XML value is read independently, so a missing element
        /// leaves its control as it was. Errors are only logged, without a message box.
        /// </summary>
        private void loadSettings()
        {
            LoadFTPServers();
            LoadFTPUsers();
            LoadFTPPorts();
            LoadFTPPwd();
            var pathToXML = System.IO.Path.Combine(GlobalFile.SysPath, "VSettings.xml");

            try
            {
                if (System.IO.File.Exists(pathToXML))
                {
                    var objXMLDoc = new System.Xml.XmlDocument();
                    objXMLDoc.Load(pathToXML);
                    var settName = objXMLDoc["ValvoTra_Settings"];

                    // If the file, the root or the SendToDeviceSettings element is missing, the
                    // XML part changes no controls.
                    if (settName != null && settName["SendToDeviceSettings"] != null)
                    {
                        var objNode2 = settName["SendToDeviceSettings"];

                        var objNode = objNode2["OtherDeviceFolder"];

                        if (objNode != null)
                            txtOtherFolder.Text = objNode.InnerText;

                        objNode = objNode2["lastSelectedTab"];

                        if (objNode != null)
                        {
                            // Conversion.Val reads the leading number of the text, so "2" gives 2
                            // and "abc" gives 0. A value too large for an int makes the checked
                            // cast throw OverflowException, which the general catch logs. That
                            // ends loading before the checkboxes and the radio option below are
                            // read.
                            var tab = checked((int)Math.Round(Conversion.Val(objNode.InnerText)));

                            // Only the upper bound is checked. With three tab pages, a stored 3 is
                            // ignored and the current tab stays selected.
                            if (tab < tabMethod.TabPages.Count)
                                tabMethod.SelectedIndex = tab;
                        }

                        objNode = objNode2["FTPOverwrite"];

                        // byte.TryParse accepts only 0 to 255. A text such as "true" or "256"
                        // fails, and the checkbox keeps its current state.
                        if (objNode != null && byte.TryParse(objNode.InnerText, out var tmp))
                            ChkOverwrite.Checked = Convert.ToBoolean(tmp);

                        objNode = objNode2["FTPDeleteOldPrj"];

                        if (objNode != null && byte.TryParse(objNode.InnerText, out var tmpi))
                            ChkOldProjects.Checked = Convert.ToBoolean(tmpi);

                        objNode = objNode2["FTPUserAdministrationFiles"];

                        if (objNode != null && byte.TryParse(objNode.InnerText, out var tmpa))
                            chkUserFiles.Checked = Convert.ToBoolean(tmpa);

                        objNode = objNode2["StartCALROZO"];

                        if (objNode != null && byte.TryParse(objNode.InnerText, out var tmpb))
                            chkStartCALROZO.Checked = Convert.ToBoolean(tmpb);

                        objNode = objNode2["lastSelectedOption"];

                        if (objNode != null)
                        {
                            var option = checked((int)Math.Round(Conversion.Val(objNode.InnerText)));

                            // Only 1 selects rdbProjectFilesOnly. Any other number, including an
                            // empty text read as 0, selects rdbAll.
                            switch (option)
                            {
                                case 0:
                                    rdbAll.Checked = true;
                                    break;

                                case 1:
                                    rdbProjectFilesOnly.Checked = true;
                                    break;

                                default:
                                    rdbAll.Checked = true;
                                    break;
                            }

                            if (Operators.CompareString(tabMethod.SelectedTab.Name, "tabOtherDevice", false) == 0 && option > 1)
                                option = 0;
                        }
                    }
                }
            }
            catch (UnauthorizedAccessException ex)
            {
                var excep = ex;
                GlobalFile.WriteToErrorLog(excep.ToString());
                ProjectData.ClearProjectError();
            }
            catch (Exception ex)
            {
                var excep = ex;
                GlobalFile.WriteToErrorLog(excep.ToString());
                ProjectData.ClearProjectError();
            }
        }

        #endregion

        #region  SMALL METHODS.RADIO BUTTONS.COMBOBOXES.BUTTONS

        /// <summary>
        /// Launches the program at GlobalFile.RemoteDisplayExecutablePath. A null or empty path
        /// shows the localized "not specified" message, and a path to a missing file shows the
        /// "file not found" message with the path appended.
        /// </summary>
        private void Button3_Click(object sender, EventArgs e)
        {
            if(GlobalFile.RemoteDisplayExecutablePath != null && Operators.CompareString(GlobalFile.RemoteDisplayExecutablePath, string.Empty, false) != 0)
            {
                if(System.IO.File.Exists(GlobalFile.RemoteDisplayExecutablePath))
                {
                    // The process is only started, and nothing waits for it or reads its exit
                    // code.
                    var loginProc = new System.Diagnostics.Process();
                    System.Diagnostics.ProcessStartInfo stratInfo = loginProc.StartInfo;
                    stratInfo.FileName = GlobalFile.RemoteDisplayExecutablePath;
                    stratInfo = null;
                    loginProc.Start();
                }
                else
                    Interaction.MsgBox(GlobalFile.Language.GetString("*FileNotFound") + " " + GlobalFile.RemoteDisplayExecutablePath, Microsoft.VisualBasic.MsgBoxStyle.Exclamation);
            }
            else
                Interaction.MsgBox(GlobalFile.Language.GetString("*RemoteDisplayToolNotSpecified"), Microsoft.VisualBasic.MsgBoxStyle.Information);
        }

        #region ENTERFOCUS.ENTER KEY.KEYUP.LOSTFOCUS.ALL COMBO BOXES

        /// <summary>
        /// When Enter (character code 13) is pressed with non-empty text, this selects the first
        /// item whose text matches case-insensitively. If there is no match, it inserts the typed
        /// text at index 0. Either way the whole text is highlighted afterward.
        /// </summary>
        private void cmbFTP_Server_KeyPress(object sender, global::System.Windows.Forms.KeyPressEventArgs e)
        {
            var cbEAddress = cmbFTP_Server;

            if (Strings.Asc(e.KeyChar) == 13 && Operators.CompareString(cbEAddress.Text, string.Empty, false) != 0)
            {
                int loopTo = cbEAddress.Items.Count - 1;

                for (int i = 0; i <= loopTo; i++)
                {
                    if (Operators.CompareString(cbEAddress.Items[i].ToString().ToLower(), cbEAddress.Text.ToLower(), false) == 0)
                    {
                        cbEAddress.SelectedIndex = i;
                        cbEAddress.SelectionStart = 0;
                        cbEAddress.SelectionLength = cbEAddress.Text.Length;

                        return;
                    }
                }

                // A new entry goes to the top of the list rather than the end.
                cbEAddress.Items.Insert(0, cmbFTP_Server.Text);
                cbEAddress.SelectionStart = 0;
                cbEAddress.SelectionLength = cbEAddress.Text.Length;
            }

            cbEAddress = null;
        }

        /// <summary>
        /// Autocompletes the server box after each key release except Backspace and Delete.
        /// Skipping those two keys lets the user delete a completed tail without it reappearing at
        /// once.
        /// </summary>
        private void cmbFTP_Server_KeyUp(object sender, global::System.Windows.Forms.KeyEventArgs e)
        {
            if (e.KeyCode != global::System.Windows.Forms.Keys.Back && e.KeyCode != global::System.Windows.Forms.Keys.Delete)
            {
                var cbEAddress = cmbFTP_Server;

                if (Operators.CompareString(qm, cbEAddress.Text, false) != 0)
                {
                    int loopTo = cbEAddress.Items.Count - 1;

                    for (int i = 0; i <= loopTo; i++)
                    {
                        // The Like pattern is the typed text lowercased plus "*", with "[" escaped
                        // as "[[]" so a bracket is matched literally. Other Like wildcards such as
                        // '?' and '#' in the typed text still act as wildcards. The first matching
                        // item wins.
                        if (LikeOperator.LikeString(cbEAddress.Items[i].ToString().ToLower(), cbEAddress.Text.ToLower().Replace("[", "[[]") + "*", CompareMethod.Binary))
                        {
                            int pos = cbEAddress.SelectionStart;
                            // The stored value is the text as typed, before completion. The
                            // completed text therefore differs from it, and the next key release
                            // searches again.
                            qm = cbEAddress.Text;
                            cbEAddress.Text = Conversions.ToString(cbEAddress.Items[i]);
                            cbEAddress.SelectionStart = pos;
                            // The caret position is kept and the completed remainder is selected.
                            // For example, typing "ser" against item "Server01" gives pos 3 and a
                            // length of 8 - 3 + 1 = 6 over the five remaining characters.
                            cbEAddress.SelectionLength = checked(Strings.Len(cbEAddress.Text) - pos + 1);

                            break;
                        }
                    }
                }

                cbEAddress = null;
            }
        }

        /// <summary>
        /// When the server box loses focus, this selects a case-insensitive match or inserts the
        /// current text at the top. There is no empty-text check here, so leaving an empty box
        /// inserts an empty item.
        /// </summary>
        private void cmbFTP_Server_LostFocus(object sender, EventArgs e)
        {
            var cbEAddress = cmbFTP_Server;

            int loopTo = cbEAddress.Items.Count - 1;

            for (int i = 0; i <= loopTo; i++)
            {
                if (Operators.CompareString(cbEAddress.Items[i].ToString().ToLower(), cbEAddress.Text.ToLower(), false) == 0)
                {
                    cbEAddress.SelectedIndex = i;

                    return;
                }
            }

            cbEAddress.Items.Insert(0, cmbFTP_Server.Text);
            cbEAddress = null;
        }

        /// <summary>
        /// This is the port version of cmbFTP_Server_KeyPress: Enter selects a case-insensitive
        /// match or inserts the typed port at index 0, then highlights the text.
        /// </summary>
        private void cmbPort_KeyPress(object sender, global::System.Windows.Forms.KeyPressEventArgs e)
        {
            var cbEPort = cmbFTP_Port;

            if (Strings.Asc(e.KeyChar) == 13 && Operators.CompareString(cbEPort.Text, string.Empty, false) != 0)
            {
                int loopTo = cbEPort.Items.Count - 1;

                for (int i = 0; i <= loopTo; i++)
                {
                    if (Operators.CompareString(cbEPort.Items[i].ToString().ToLower(), cbEPort.Text.ToLower(), false) == 0)
                    {
                        cbEPort.SelectedIndex = i;
                        cbEPort.SelectionStart = 0;
                        cbEPort.SelectionLength = cbEPort.Text.Length;

                        return;
                    }
                }

                cbEPort.Items.Insert(0, cmbFTP_Port.Text);
                cbEPort.SelectionStart = 0;
                cbEPort.SelectionLength = cbEPort.Text.Length;
            }

            cbEPort = null;
        }

        /// <summary>
        /// This is the port version of the server autocompletion, with qn holding the
        /// pre-completion text. Port "21" typed as "2" completes to "21" with the trailing "1"
        /// selected.
        /// </summary>
        private void cmbPort_KeyUp(object sender, global::System.Windows.Forms.KeyEventArgs e)
        {
            if (e.KeyCode != global::System.Windows.Forms.Keys.Back && e.KeyCode != global::System.Windows.Forms.Keys.Delete)
            {
                var cbEPort = cmbFTP_Port;

                if (Operators.CompareString(qn, cbEPort.Text, false) != 0)
                {
                    int loopTo = cbEPort.Items.Count - 1;

                    for (int i = 0; i <= loopTo; i++)
                    {
                        if (LikeOperator.LikeString(cbEPort.Items[i].ToString().ToLower(), cbEPort.Text.ToLower().Replace("[", "[[]") + "*", CompareMethod.Binary))
                        {
                            int pos = cbEPort.SelectionStart;
                            qn = cbEPort.Text;
                            cbEPort.Text = Conversions.ToString(cbEPort.Items[i]);
                            cbEPort.SelectionStart = pos;
                            cbEPort.SelectionLength = checked(Strings.Len(cbEPort.Text) - pos + 1);

                            break;
                        }
                    }
                }

                cbEPort = null;
            }
        }

        /// <summary>
        /// When the port box loses focus, this selects a matching port or inserts the current text
        /// at the top. An empty text becomes an empty item, which SaveFTPPorts skips when writing.
        /// </summary>
        private void cmbPort_LostFocus(object sender, EventArgs e)
        {
            var cbEAddress = cmbFTP_Port;
            int loopTo = cbEAddress.Items.Count - 1;

            for (int i = 0; i <= loopTo; i++)
            {
                if (Operators.CompareString(cbEAddress.Items[i].ToString().ToLower(), cbEAddress.Text.ToLower(), false) == 0)
                {
                    cbEAddress.SelectedIndex = i;

                    return;
                }
            }

            cbEAddress.Items.Insert(0, cmbFTP_Port.Text);
            cbEAddress = null;
        }

        /// <summary>
        /// This is the user-name version of the Enter handling: it selects a case-insensitive match
        /// or inserts the typed name at index 0, then highlights the text.
        /// </summary>
        private void cmbUser_KeyPress(object sender, global::System.Windows.Forms.KeyPressEventArgs e)
        {
            var cbEUser = cmbFTP_User;

            if (Strings.Asc(e.KeyChar) == 13 && Operators.CompareString(cbEUser.Text, string.Empty, false) != 0)
            {
                int loopTo = cbEUser.Items.Count - 1;

                for (int i = 0; i <= loopTo; i++)
                {
                    if (Operators.CompareString(cbEUser.Items[i].ToString().ToLower(), cbEUser.Text.ToLower(), false) == 0)
                    {
                        cbEUser.SelectedIndex = i;
                        cbEUser.SelectionStart = 0;
                        cbEUser.SelectionLength = cbEUser.Text.Length;

                        return;
                    }
                }

                cbEUser.Items.Insert(0, cmbFTP_User.Text);
                cbEUser.SelectionStart = 0;
                cbEUser.SelectionLength = cbEUser.Text.Length;
            }

            cbEUser = null;
        }

        /// <summary>
        /// This is the user-name version of the autocompletion, with qo holding the pre-completion
        /// text. Backspace and Delete are ignored for the same reason as in the server box.
        /// </summary>
        private void cmbUser_KeyUp(object sender, global::System.Windows.Forms.KeyEventArgs e)
        {
            if (e.KeyCode != global::System.Windows.Forms.Keys.Back && e.KeyCode != global::System.Windows.Forms.Keys.Delete)
            {
                var cbEUser = cmbFTP_User;

                if (Operators.CompareString(qo, cbEUser.Text, false) != 0)
                {
                    int loopTo = cbEUser.Items.Count - 1;

                    for (int i = 0; i <= loopTo; i++)
                    {
                        if (LikeOperator.LikeString(cbEUser.Items[i].ToString().ToLower(), cbEUser.Text.ToLower().Replace("[", "[[]") + "*", CompareMethod.Binary))
                        {
                            int pos = cbEUser.SelectionStart;
                            qo = cbEUser.Text;
                            cbEUser.Text = Conversions.ToString(cbEUser.Items[i]);
                            cbEUser.SelectionStart = pos;
                            cbEUser.SelectionLength = checked(Strings.Len(cbEUser.Text) - pos + 1);

                            break;
                        }
                    }
                }

                cbEUser = null;
            }
        }

        /// <summary>
        /// When the user box loses focus, this selects a case-insensitive match or inserts the
        /// current text at the top, even if that text is empty.
        /// </summary>
        private void cmbUser_LostFocus(object sender, EventArgs e)
        {
            var cbEUser = cmbFTP_User;
            int loopTo = cbEUser.Items.Count - 1;

            for (int i = 0; i <= loopTo; i++)
            {
                if (Operators.CompareString(cbEUser.Items[i].ToString().ToLower(), cbEUser.Text.ToLower(), false) == 0)
                {
                    cbEUser.SelectedIndex = i;

                    return;
                }
            }

            cbEUser.Items.Insert(0, cmbFTP_User.Text);
            cbEUser = null;
        }

        #endregion

        #region KILLVOK/STARTVOK

        /// <summary>
        /// Kills CALROZO on the device, but only while the tabFTP tab is selected. On any other tab
        /// it does nothing. Success means the chosen transport returned an empty string; any other
        /// text counts as failure and is logged.
        /// </summary>
        private void btnKillCALROZO_Click(object sender, EventArgs e)
        {
            try
            {
                if (Operators.CompareString(tabMethod.SelectedTab.Name, "tabFTP", false) == 0)
                {
                    _ftpIP = GetFTPAddress();
                    _ftpUser = cmbFTP_User.Text;
                    _ftpPwd = TextBox_FTP_PASS.Text;

                    // If the port text does not parse as a short, port 21 is used. For example,
                    // "2121" gives 2121, while "abc" or "70000" gives 21.
                    if (!short.TryParse(cmbFTP_Port.Text, out _ftpPort))
                        _ftpPort = 21;

                    // The progress text is assigned to _notification before OnThreadSetOutput is
                    // called, and the same order holds for _notificationStatus and
                    // OnThreadSetStatus below.
                    _notification = GlobalFile.Language.GetString("*sendToDevice_KillingCALROZO");
                    OnThreadSetOutput();
                    var isTelnet = false;

                    // Telnet is chosen when the trimmed device name starts, case-insensitively,
                    // with one of the listed prefixes; for example, " vtp-ic 12" matches "VTP-IC".
                    // The checks only ever set the flag to true, so their order does not matter.
                    if (_vtpInfo.Name != null)
                    {
                        if (_vtpInfo.Name.Trim().StartsWith("VTP-IC", System.StringComparison.InvariantCultureIgnoreCase))
                            isTelnet = true;

                        if (_vtpInfo.Name.Trim().StartsWith("VTP-TC", System.StringComparison.InvariantCultureIgnoreCase))
                            isTelnet = true;

                        if (_vtpInfo.Name.Trim().StartsWith("VTP-BC", System.StringComparison.InvariantCultureIgnoreCase))
                            isTelnet = true;

                        if (_vtpInfo.Name.Trim().StartsWith("VGATE-CS", System.StringComparison.InvariantCultureIgnoreCase))
                            isTelnet = true;

                        if (_vtpInfo.Name.Trim().StartsWith("VGATE-P", System.StringComparison.InvariantCultureIgnoreCase))
                            isTelnet = true;

                        if (_vtpInfo.Name.Trim().StartsWith("GeCo", System.StringComparison.InvariantCultureIgnoreCase))
                            isTelnet = true;
                    }

                    // When _runningWin7 is set, Telnet is forced whatever the device name is.
                    if (_runningWin7)
                        isTelnet = true;

                    string rtn;

                    if (isTelnet)
                        rtn = sendTelnetCommand(TelnetCommand.KillCALROZO);
                    else
                    {
                        // GetDevicePath is called only on the HTTP path, immediately before the
                        // HTTP kill request.
                        GetDevicePath();
                        rtn = KilleVOKHTTP();
                    }

                    if (Operators.CompareString(rtn, string.Empty, false) == 0)
                        _notificationStatus = TransmissionStatus.TransmissionStatus_OK;
                    else
                    {
                        _notificationStatus = TransmissionStatus.TransmissionStatus_Failed;
                        GlobalFile.WriteToErrorLog(rtn);
                    }

                    OnThreadSetStatus();
                    rtn = null;
                }
            }
            catch (System.Resources.MissingManifestResourceException ex)
            {
                var Excep = ex;
                _notification = GlobalFile.Language.GetString("*sendToDevice_DLLError");
                OnThreadSetOutput();
                _notificationStatus = TransmissionStatus.TransmissionStatus_Warning;
                OnThreadSetStatus();
                GlobalFile.WriteToErrorLog(Excep.ToString());
                ProjectData.ClearProjectError();
            }
            catch (Exception ex)
            {
                var excep = ex;
                _notification = GlobalFile.Language.GetString("*sendToDevice_Error");
                OnThreadSetOutput();
                _notificationStatus = TransmissionStatus.TransmissionStatus_Warning;
                OnThreadSetStatus();
                GlobalFile.WriteToErrorLog(excep.ToString());
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Starts CALROZO on the device, but only while the tabFTP tab is selected. It reads the
        /// same connection fields and port fallback as the kill handler and reports through the
        /// same notification fields.
        /// </summary>
        private void frmSendToDevice_btnStartCALROZO_Click(object sender, EventArgs e)
        {
            try
            {
                // This mirrors btnKillCALROZO_Click, including the same device-prefix rule for
                // choosing Telnet; a change to that prefix list has to be made in both handlers.
                if (Operators.CompareString(tabMethod.SelectedTab.Name, "tabFTP", false) == 0)
                {
                    _ftpIP = GetFTPAddress();
                    _ftpUser = cmbFTP_User.Text;
                    _ftpPwd = TextBox_FTP_PASS.Text;

                    // An unparsable or out-of-range port text falls back to 21, as in the kill
                    // handler.
                    if (!short.TryParse(cmbFTP_Port.Text, out _ftpPort))
                        _ftpPort = 21;

                    _notification = GlobalFile.Language.GetString("*sendToDevice_startingCALROZO");
                    OnThreadSetOutput();
                    var rtn = string.Empty;
                    var isTelnet = false;

                    if (_vtpInfo.Name != null)
                    {
                        if (_vtpInfo.Name.Trim().StartsWith("VTP-IC", System.StringComparison.InvariantCultureIgnoreCase))
                            isTelnet = true;

                        if (_vtpInfo.Name.Trim().StartsWith("VTP-TC", System.StringComparison.InvariantCultureIgnoreCase))
                            isTelnet = true;

                        if (_vtpInfo.Name.Trim().StartsWith("VTP-BC", System.StringComparison.InvariantCultureIgnoreCase))
                            isTelnet = true;

                        if (_vtpInfo.Name.Trim().StartsWith("VGATE-CS", System.StringComparison.InvariantCultureIgnoreCase))
                            isTelnet = true;

                        if (_vtpInfo.Name.Trim().StartsWith("VGATE-P", System.StringComparison.InvariantCultureIgnoreCase))
                            isTelnet = true;

                        if (_vtpInfo.Name.Trim().StartsWith("GeCo", System.StringComparison.InvariantCultureIgnoreCase))
                            isTelnet = true;
                    }

                    if (_runningWin7)
                        isTelnet = true;

                    // Telnet sends the start command, while the HTTP path first calls
                    // GetDevicePath and then StarteVOKHTTP.
                    if (isTelnet)
                        rtn = sendTelnetCommand(TelnetCommand.StartCALROZO);
                    else
                    {
                        GetDevicePath();
                        rtn = StarteVOKHTTP();
                    }

                    // An empty result string means success. Any other returned text is treated as
                    // the error description and written to the error log.
                    if (Operators.CompareString(rtn, string.Empty, false) == 0)
                        _notificationStatus = TransmissionStatus.TransmissionStatus_OK;
                    else
                    {
                        _notificationStatus = TransmissionStatus.TransmissionStatus_Failed;
                        GlobalFile.WriteToErrorLog(rtn);
                    }

                    OnThreadSetStatus();
                    rtn = null;
                }
            }
            catch (System.Resources.MissingManifestResourceException ex)
            {
                var Excep = ex;
                _notification = GlobalFile.Language.GetString("*sendToDevice_DLLError");
                OnThreadSetOutput();
                _notificationStatus = TransmissionStatus.TransmissionStatus_Warning;
                OnThreadSetStatus();
                GlobalFile.WriteToErrorLog(Excep.ToString());
                ProjectData.ClearProjectError();
            }
            catch (Exception ex)
            {
                var excep = ex;
                _notification = GlobalFile.Language.GetString("*sendToDevice_Error");
                OnThreadSetOutput();
                _notificationStatus = TransmissionStatus.TransmissionStatus_Warning;
                OnThreadSetStatus();
                GlobalFile.WriteToErrorLog(excep.ToString());
                ProjectData.ClearProjectError();
            }
        }

        #endregion

        #endregion
    }
}
