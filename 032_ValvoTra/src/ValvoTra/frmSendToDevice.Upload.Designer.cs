#pragma warning disable IDE0044, IDE0051, IDE0060, IDE1006
using System;
using System.Drawing;
using Microsoft.VisualBasic;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;
namespace ValvoTra
{
    public partial class frmSendToDevice : Form
    {
        private void UploadFilesToFTPServer()
        {
            System.Net.FtpWebRequest objFTPRequest = null;
            System.IO.Stream objFTPRequestStream = null;
            System.Net.WebResponse objFTPResponse = null;
            System.IO.StreamReader objFTPReader = null;
            try
            {
                // User files on the device; these are not overwritten or deleted
                var vlist = new string[] { "VLOGTIM.TXT", "VDIV.TXT", "VBENA.TXT", "VBESCA.TXT", "VBESEC.TXT", "VRESEC.TXT", "VREBEZ.TXT", 
                                           "VSEC84.DAT", "VBENA84.dat", "VRE84.DAT", "VREEXT84.dat", "Vdf_Sav.BIN" };
                // Fix formatting of ftpserver address
                string ftpserver = "ftp://" + _ftpIP.TrimEnd("/\\ \0".ToCharArray()) + ":" + _ftpPort.ToString();
                // Check if connection can be established
                _notification = GlobalFile.Language.GetString("*frmSendToDevice_EstablishingConnection") + " " + _ftpIP;
                OnThreadSetOutput();
                int counter = 0;
                bool connected = false;
                while (true)
                {
                    if (CheckConnection(ref objFTPRequest, ftpserver) == true)
                    {
                        // Successfull connection test
                        _notificationStatus = TransmissionStatus.TransmissionStatus_OK;
                        OnThreadSetStatus();
                        connected = true;
                        break;
                    }
                    else
                    {
                        // Failed connection test
                        _notificationStatus = TransmissionStatus.TransmissionStatus_Failed;
                        OnThreadSetStatus();
                        if (counter >= 2)
                        {
                            break;
                        }
                        counter += 1;
                        System.Threading.Thread.Sleep(1000);
                        _notificationStatus = TransmissionStatus.TransmissionStatus_Warning;
                        OnThreadSetStatus();
                    }
                }
                if (connected)
                {
                    // ftp operations
                    ftpserver += "/calrozo/";
                    var llist = new System.Collections.Generic.List<string>();
                    string filelistname;
                    string vokfilelist;
                    filelistname = ftpserver + GlobalFile.glbProject.Projectname + "/FileInfo.xml";
                    vokfilelist = ftpserver + "CALROZOInfo.xml";
                    string localFile;
                    localFile = System.IO.Path.Combine(GlobalFile.glbProject.Path, "RemoteFileInfo.xml");
                    string localCALROZODirectory;
                    localCALROZODirectory = System.IO.Path.Combine(GlobalFile.glbProject.Path, "RemoteCALROZOInfo.xml");

                    System.Xml.XmlDocument xmlremoteInfo = null;
                    if (ChkOldProjects.Checked == false)
                    {
                        // Download remote FileInfo
                        xmlremoteInfo = GetRemoteProjectInfo(ref objFTPRequest, filelistname, localFile, false);
                    }

                    // Download remote CALROZOInfo
                    var xmlremoteCALROZOInfo = GetRemoteCALROZOInfo(ref objFTPRequest, vokfilelist, localCALROZODirectory, false);

                    // Compare remote and local files (.Net) and create list of files whick should be updated
                    // Returns list in _filelist (Project)
                    CompareXMLFiles(System.IO.Path.Combine(GlobalFile.glbProject.Path, "FileInfo.xml"), localFile, ref _filelist);

                    // Returns list in _calrozoList (CALROZO)
                    CompareXMLFiles(System.IO.Path.Combine(GlobalFile.AppPath, "CALROZOInfo.xml"), localCALROZODirectory, ref _calrozoList);

                    bool hasCALROZOFilesToCopy;
                    hasCALROZOFilesToCopy = (_calrozoList is not null) && _calrozoList.Count > 0;
                    bool hasProjectFilesToCopy;
                    hasProjectFilesToCopy = (_filelist is not null) && _filelist.Count > 0;

                    // Cleanup
                    try
                    {
                        if (System.IO.File.Exists(localCALROZODirectory))
                        {
                            System.IO.File.Delete(localCALROZODirectory);
                        }

                        if (System.IO.File.Exists(localFile))
                        {
                            System.IO.File.Delete(localFile);
                        }

                        if (_filelist is not null)
                        {
                            _filelist.Clear();
                            _filelist = null;
                        }
                    }
                    catch (Exception ex)
                    {
                        ProjectData.SetProjectError(ex);
                        GlobalFile.WriteToErrorLog(ex.ToString());
                        ProjectData.ClearProjectError();
                    }

                    // If nothing to update, we will exit here
                    if (ChkOverwrite.Checked == false && ChkOldProjects.Checked == false)
                    {
                        // Only send CALROZO if necessary
                        if (rdbAll.Checked == false || hasCALROZOFilesToCopy == false)
                        {
                            // Project files are fine, CALROZO files are fine
                            if (hasProjectFilesToCopy == false)
                            {
                                _notification = GlobalFile.Language.GetString("*frmSendToDevice_NothingToCopy");
                                OnThreadSetOutput();
                                _notificationStatus = TransmissionStatus.TransmissionStatus_Info;
                                OnThreadSetStatus();
                                return;
                            }
                        }
                    }

                    // ------- kill CALROZO

                    int[] crc32Table;
                    crc32Table = GlobalFile.CreateCRC32Table();
                    GetDevicePath();
                    _notification = GlobalFile.Language.GetString("*sendToDevice_KillingCALROZO");
                    OnThreadSetOutput();

                    // Kill the process CALROZO
                    bool isEmbeddedDevice;
                    isEmbeddedDevice = false;
                    if (_vtpInfo.Name is not null)
                    {
                        if (_vtpInfo.Name.Trim().StartsWith("VTP-IC", StringComparison.InvariantCultureIgnoreCase))
                        {
                            isEmbeddedDevice = true;
                        }

                        if (_vtpInfo.Name.Trim().StartsWith("VTP-TC", StringComparison.InvariantCultureIgnoreCase))
                        {
                            isEmbeddedDevice = true;
                        }

                        if (_vtpInfo.Name.Trim().StartsWith("VTP-BC", StringComparison.InvariantCultureIgnoreCase))
                        {
                            isEmbeddedDevice = true;
                        }

                        if (_vtpInfo.Name.Trim().StartsWith("VGATE-CS", StringComparison.InvariantCultureIgnoreCase))
                        {
                            isEmbeddedDevice = true;
                        }

                        if (_vtpInfo.Name.Trim().StartsWith("VGATE-P", StringComparison.InvariantCultureIgnoreCase))
                        {
                            isEmbeddedDevice = true;
                        }

                        if (_vtpInfo.Name.Trim().StartsWith("GeCo", StringComparison.InvariantCultureIgnoreCase))
                        {
                            isEmbeddedDevice = true;
                        }
                    }

                    if (_runningWin7 == true)
                    {
                        isEmbeddedDevice = true;
                    }

                    string result;
                    result = string.Empty;
                    if (isEmbeddedDevice == true)
                    {
                        // Kill process CALROZO via telnet
                        result = sendTelnetCommand(TelnetCommand.KillCALROZO);
                    }
                    else
                    {
                        // Kill process CALROZO via http
                        GetDevicePath();
                        result = KilleVOKHTTP();
                    }

                    // Wait
                    System.Threading.Thread.Sleep(2500);
                    if (result == string.Empty)
                    {
                        _notificationStatus = TransmissionStatus.TransmissionStatus_OK;
                    }
                    else
                    {
                        _notificationStatus = TransmissionStatus.TransmissionStatus_Failed;
                        GlobalFile.WriteToErrorLog(result);
                    }

                    OnThreadSetStatus();
                    result = null;

                    if (ChkOldProjects.Checked)
                    {
                        var _filestodelete = new System.Collections.Generic.List<string>();
                        var _FolderToDelete = new System.Collections.Generic.List<string>();

                        // Delete project file (*.prj !!)
                        {
                            objFTPRequest = (System.Net.FtpWebRequest)System.Net.WebRequest.Create(ftpserver);
                            if (objFTPRequest is not null)
                            {
                                var w = objFTPRequest;
                                w.Proxy = GetProxy();
                                w.Credentials = new System.Net.NetworkCredential(_ftpUser, _ftpPwd);
                                w.KeepAlive = false;
                                w.Method = System.Net.WebRequestMethods.Ftp.ListDirectory;
                                w.UseBinary = true;
                                w.UsePassive = true;
                                w = null;
                                objFTPResponse = objFTPRequest.GetResponse();
                                if (objFTPResponse is not null)
                                {
                                    objFTPRequestStream = objFTPResponse.GetResponseStream();
                                    if (objFTPRequestStream is not null)
                                    {
                                        objFTPReader = new System.IO.StreamReader(objFTPRequestStream, System.Text.Encoding.Default);
                                        string listContent;
                                        listContent = objFTPReader.ReadToEnd();
                                        objFTPReader.Close();
                                        objFTPReader.Dispose();
                                        objFTPReader = null;
                                        if (listContent is not null)
                                        {
                                            if (listContent != string.Empty)
                                            {
                                                // ...and split it into lines
                                                string[] strLines;
                                                strLines = listContent.Split(new[] { "\r" }, StringSplitOptions.None);
                                                if (strLines is not null && strLines.Length > 0)
                                                {
                                                    foreach (string strLine in strLines)
                                                    {
                                                        string strLineCleaned;
                                                        strLineCleaned = strLine.Trim();
                                                        if (string.Equals(System.IO.Path.GetExtension(strLineCleaned), ".prj", StringComparison.OrdinalIgnoreCase))
                                                        {
                                                            _filestodelete.Add(strLineCleaned);
                                                            _FolderToDelete.Add(System.IO.Path.GetFileNameWithoutExtension(strLineCleaned));
                                                        }

                                                        strLineCleaned = null;
                                                    }
                                                }

                                                strLines = null;
                                            }
                                        }

                                        listContent = null;
                                        objFTPRequestStream.Close();
                                        objFTPRequestStream.Dispose();
                                        objFTPRequestStream = null;
                                    }

                                    objFTPResponse.Close();
                                    objFTPResponse = null;
                                }
                            }

                            objFTPRequest = null;
                        }

                        // Now delete all project files
                        if (_filestodelete is not null && _filestodelete.Count > 0)
                        {
                            foreach (string s in _filestodelete)
                            {
                                _notification = GlobalFile.Language.GetString("*sendToDevice_delete") + " " + s;
                                OnThreadSetOutput();
                                if (DeleteFTPFile(ref objFTPRequest, ftpserver + s))
                                {
                                    _notificationStatus = TransmissionStatus.TransmissionStatus_OK;
                                }
                                else
                                {
                                    _notificationStatus = TransmissionStatus.TransmissionStatus_Failed;
                                }

                                OnThreadSetStatus();
                            }
                        }

                        // Cleanup directories...
                        if (_FolderToDelete is not null && _FolderToDelete.Count > 0)
                        {
                            foreach (string s in _FolderToDelete)
                            {
                                if (DeleteFTPDirectory(ref objFTPRequest, ftpserver + s))
                                {
                                    _notificationStatus = TransmissionStatus.TransmissionStatus_OK;
                                }
                                else
                                {
                                    _notificationStatus = TransmissionStatus.TransmissionStatus_Failed;
                                }

                                _notification = GlobalFile.Language.GetString("*sendToDevice_delete") + " " + s;
                                OnThreadSetOutput();
                                OnThreadSetStatus();
                            }
                        }

                        _filestodelete = null;
                        _FolderToDelete = null;
                    }

                    var scriptingInterfacesChkNeeded = false;
                    if (GlobalFile.glbProject.Scripte > 0 && rdbAll.Checked == false)
                    {
                        string localFI = string.Empty;
                        System.IO.FileInfo localFileInfoSI;
                        var fxs = ListFTPDirectoryDetails(ref objFTPRequest, ftpserver);
                        if (fxs is not null)
                        {
                            foreach (FTPDirectoryListItem fx in fxs)
                            {
                                if (fx is not null)
                                {
                                    if (fx.IsDirectory == false && string.Equals(fx.Name, "ScriptingInterfaces.dll", StringComparison.OrdinalIgnoreCase))
                                    {
                                        localFI = System.IO.Path.Combine(GlobalFile.AppPath, "ScriptingInterfaces.dll");
                                        if (System.IO.File.Exists(localFI) == true)
                                        {
                                            localFileInfoSI = new System.IO.FileInfo(localFI);
                                            if (localFileInfoSI is not null)
                                            {
                                                double _remoteFileSize;
                                                double _localfileSize;
                                                _remoteFileSize = fx.Size;
                                                _localfileSize = localFileInfoSI.Length;
                                                if (_remoteFileSize < _localfileSize)
                                                {
                                                    {
                                                        var withBlock = Interaction.MsgBox(GlobalFile.Language.GetString("*UpdateScriptingInterfaces"), MsgBoxStyle.Question | MsgBoxStyle.YesNo);
                                                        if (withBlock == MsgBoxResult.Yes)
                                                        {
                                                            scriptingInterfacesChkNeeded = true;
                                                        }
                                                    }
                                                }
                                            }
                                        }

                                        localFI = null;
                                    }
                                }
                            }
                        }

                        fxs = null;
                    }

                    var fbInterfacesChkNeeded = false;
                    if (GlobalFile.glbProject.FB > 0 && rdbAll.Checked == false)
                    {
                        string localFI = string.Empty;
                        System.IO.FileInfo localFileInfoFB;
                        var fxs = ListFTPDirectoryDetails(ref objFTPRequest, ftpserver);
                        if (fxs is not null)
                        {
                            foreach (FTPDirectoryListItem fx in fxs)
                            {
                                if (fx is not null)
                                {
                                    if (fx.IsDirectory == false && string.Equals(fx.Name, "FB_Interfaces.dll", StringComparison.OrdinalIgnoreCase))
                                    {
                                        localFI = System.IO.Path.Combine(GlobalFile.AppPath, "FB_Interfaces.dll");
                                        if (System.IO.File.Exists(localFI) == true)
                                        {
                                            localFileInfoFB = new System.IO.FileInfo(localFI);
                                            if (localFileInfoFB is not null)
                                            {
                                                double _remoteFileSize;
                                                double _localfileSize;
                                                _remoteFileSize = fx.Size;
                                                _localfileSize = localFileInfoFB.Length;
                                                if (_remoteFileSize < _localfileSize)
                                                {
                                                    {
                                                        var withBlock = Interaction.MsgBox(GlobalFile.Language.GetString("*UpdateFBInterfaces"), MsgBoxStyle.Question | MsgBoxStyle.YesNo);
                                                        if (withBlock == MsgBoxResult.Yes)
                                                        {
                                                            fbInterfacesChkNeeded = true;
                                                        }
                                                    }
                                                }
                                            }
                                        }

                                        localFI = null;
                                    }
                                }
                            }
                        }

                        fxs = null;
                    }

                    var copiedCalrozoFiles = 0;
                    if (rdbAll.Checked || scriptingInterfacesChkNeeded || fbInterfacesChkNeeded)
                    {
                        copiedCalrozoFiles = 0;
                        string _filedirectory;
                        _filedirectory = GlobalFile.AppPath;

                        // DRANETRA Files
                        string _fileToCopy;
                        bool TwinCAT_DRANETRA = false;
                        var FilestoCopy = new System.Collections.Generic.List<string>();
                        var _usedVKMs = Channel.GetUsedVKMs();
                        foreach (int i in _usedVKMs)
                        {
                            _fileToCopy = System.IO.Path.Combine(GlobalFile.AppPath, Channel.getDRANETRAFilenameDotNet(i));
                            FilestoCopy.Add(_fileToCopy);
                            switch (i)
                            {
                                case (int)Channel.DRANETRA_TYPE.DRANETRA_15CE:
                                    {
                                        TwinCAT_DRANETRA = true;
                                        break;
                                    }
                            }
                        }

                        _usedVKMs = null;
                        foreach (string s in FilestoCopy)
                        {
                            if (ChkOverwrite.Checked == true || CheckFile(xmlremoteCALROZOInfo, _filedirectory, System.IO.Path.GetFileName(s), crc32Table) == true)
                            {
                                _notification = System.IO.Path.GetFileName(s);
                                OnThreadSetOutput();
                                copiedCalrozoFiles = copiedCalrozoFiles + 1;
                                if (UploadFileFTP(ref objFTPRequest, ftpserver + System.IO.Path.GetFileName(s), s))
                                {
                                    _notificationStatus = TransmissionStatus.TransmissionStatus_OK;
                                }
                                else
                                {
                                    _notificationStatus = TransmissionStatus.TransmissionStatus_Failed;
                                }

                                OnThreadSetStatus();
                            }
                        }

                        FilestoCopy = null;

                        // TwinCAT Files
                        string _fileToCopy2;
                        if (TwinCAT_DRANETRA == true)
                        {
                            _fileToCopy2 = System.IO.Path.Combine(GlobalFile.AppPath, "CF_Assemblies");
                            var FilestoCopy2 = new[] { System.IO.Path.Combine(GlobalFile.AppPath, @"CF_Assemblies\dranetra_15CE.dll"), System.IO.Path.Combine(GlobalFile.AppPath, @"CF_Assemblies\TwinCAT.Ads.dll"), System.IO.Path.Combine(GlobalFile.AppPath, @"CF_Assemblies\TcAdsDllCe.dll") };
                            foreach (string s in FilestoCopy2)
                            {
                                if (ChkOverwrite.Checked == true || CheckFile(xmlremoteCALROZOInfo, _fileToCopy2, System.IO.Path.GetFileName(s), crc32Table) == true)
                                {
                                    _notification = System.IO.Path.GetFileName(s);
                                    OnThreadSetOutput();
                                    copiedCalrozoFiles = copiedCalrozoFiles + 1;
                                    if (UploadFileFTP(ref objFTPRequest, ftpserver + System.IO.Path.GetFileName(s), s))
                                    {
                                        _notificationStatus = TransmissionStatus.TransmissionStatus_OK;
                                    }
                                    else
                                    {
                                        _notificationStatus = TransmissionStatus.TransmissionStatus_Failed;
                                    }

                                    OnThreadSetStatus();
                                }
                            }
                        }

                        // database && .net Files from CF_Assemblies
                        bool Needs_Net_Files;
                        Needs_Net_Files = false;
                        if (_vtpInfo.OS is not null)
                        {
                            if (_vtpInfo.OS.Trim().StartsWith("CE", StringComparison.InvariantCultureIgnoreCase))
                            {
                                Needs_Net_Files = true;
                            }
                        }

                        bool Needs_Net_Files_X86;
                        Needs_Net_Files_X86 = false;
                        if (_vtpInfo.Platform is not null)
                        {
                            if (Strings.InStr(_vtpInfo.Platform.Trim(), "X86", CompareMethod.Binary) > 0)
                            {
                                Needs_Net_Files_X86 = true;
                            }
                        }

                        if (GlobalFile.glbProject.dbConnections is not null && GlobalFile.glbProject.dbConnections.Count > 0)
                        {
                            string _fileToCopy3;
                            _fileToCopy3 = System.IO.Path.Combine(GlobalFile.AppPath, "CF_Assemblies");
                            var FilestoCopy3 = new[] { System.IO.Path.Combine(GlobalFile.AppPath, @"CF_Assemblies\MySql.Data.CF.dll"), System.IO.Path.Combine(GlobalFile.AppPath, @"CF_Assemblies\FirebirdSql.Data.FirebirdClient.dll"), System.IO.Path.Combine(GlobalFile.AppPath, @"CF_Assemblies\System.Data.SqlClient.dll"), System.IO.Path.Combine(GlobalFile.AppPath, @"CF_Assemblies\dbnetlib.dll") };
                            foreach (string s in FilestoCopy3)
                            {
                                if (ChkOverwrite.Checked == true || CheckFile(xmlremoteCALROZOInfo, _fileToCopy3, System.IO.Path.GetFileName(s), crc32Table) == true)
                                {
                                    _notification = System.IO.Path.GetFileName(s);
                                    OnThreadSetOutput();
                                    copiedCalrozoFiles = copiedCalrozoFiles + 1;
                                    if (UploadFileFTP(ref objFTPRequest, ftpserver + System.IO.Path.GetFileName(s), s))
                                    {
                                        _notificationStatus = TransmissionStatus.TransmissionStatus_OK;
                                    }
                                    else
                                    {
                                        _notificationStatus = TransmissionStatus.TransmissionStatus_Failed;
                                    }

                                    OnThreadSetStatus();
                                }
                            }

                            FilestoCopy3 = null;
                            _fileToCopy3 = null;
                        }

                        // VOKplus and Interfaces

                        var FilestoCopy4 = new[] {
                                System.IO.Path.Combine(GlobalFile.AppPath, "VOKPLUS.exe"),
                                System.IO.Path.Combine(GlobalFile.AppPath, "ScriptingInterfaces.dll"),
                                System.IO.Path.Combine(GlobalFile.AppPath, "FB_Interfaces.dll"),
                                System.IO.Path.Combine(GlobalFile.AppPath, "OpenNETCF.dll"),
                                System.IO.Path.Combine(GlobalFile.AppPath, "utility.dll"),
                                System.IO.Path.Combine(GlobalFile.AppPath, "Schnittstellen.dll"),
                                System.IO.Path.Combine(GlobalFile.AppPath, "locale.ini"),
                                System.IO.Path.Combine(GlobalFile.AppPath, "KillCALROZO.exe"),
                                System.IO.Path.Combine(GlobalFile.AppPath, "Dart.SNMP.CF20.dll"),
                                System.IO.Path.Combine(GlobalFile.AppPath, "NetInfo.exe")
                            };
                        foreach (string i in FilestoCopy4)
                        {
                            if (ChkOverwrite.Checked == true || CheckFile(xmlremoteCALROZOInfo, _filedirectory, System.IO.Path.GetFileName(i), crc32Table) == true)
                            {
                                _notification = System.IO.Path.GetFileName(System.IO.Path.GetFileName(i));
                                OnThreadSetOutput();
                                copiedCalrozoFiles = copiedCalrozoFiles + 1;
                                if (UploadFileFTP(ref objFTPRequest, ftpserver + System.IO.Path.GetFileName(i), i))
                                {
                                    _notificationStatus = TransmissionStatus.TransmissionStatus_OK;
                                }
                                else
                                {
                                    _notificationStatus = TransmissionStatus.TransmissionStatus_Failed;
                                }

                                OnThreadSetStatus();
                            }
                        }

                        // Upload new vokinfo.xml.
                        if (copiedCalrozoFiles > 0)
                        {
                            var vokinfolocal = System.IO.Path.Combine(GlobalFile.AppPath, "CALROZOInfo.xml");
                            UploadFileFTP(ref objFTPRequest, ftpserver + System.IO.Path.GetFileName(vokinfolocal), vokinfolocal);
                            vokinfolocal = null;
                        }
                    }

                    // Upload the CALROZO ini
                    {
                        string vokinifilename;
                        vokinifilename = adaptVOKINI();
                        if (UploadFileFTP(ref objFTPRequest, ftpserver + System.IO.Path.GetFileName(vokinifilename), vokinifilename))
                        {
                        }
                    }

                    // Upload the project file..
                    if (CheckFile(xmlremoteInfo, System.IO.Directory.GetParent(GlobalFile.glbProject.Path).FullName, System.IO.Path.GetFileName(GlobalFile.glbProject.Filename), crc32Table) == true)
                    {
                        _notification = System.IO.Path.GetFileName(GlobalFile.glbProject.Filename);
                        OnThreadSetOutput();
                        if (UploadFileFTP(ref objFTPRequest, ftpserver + System.IO.Path.GetFileName(GlobalFile.glbProject.Filename), GlobalFile.glbProject.Filename))
                        {
                            _notificationStatus = TransmissionStatus.TransmissionStatus_OK;
                        }
                        else
                        {
                            llist.Add(System.IO.Path.GetFileName(GlobalFile.glbProject.Filename));
                            _notificationStatus = TransmissionStatus.TransmissionStatus_Failed;
                        }

                        OnThreadSetStatus();
                    }

                    // Check if directory already exists
                    if (CreateFTPDirectory(ref objFTPRequest, ftpserver + GlobalFile.glbProject.Projectname))
                    {
                    }
                    else
                    {
                        _notificationStatus = TransmissionStatus.TransmissionStatus_Failed;
                    }

                    var remoteFiles = new System.Collections.Generic.List<FTPDirectoryListItem>();

                    // Also retrieve informations about files located in remote directory 
                    if (ChkOverwrite.Checked == false)
                    {
                        remoteFiles = ListFTPDirectoryDetails(ref objFTPRequest, ftpserver + GlobalFile.glbProject.Projectname);
                    }

                    // Ok, now iterate through all files...
                    if (System.IO.Directory.Exists(GlobalFile.glbProject.Path))
                    {
                        {
                            var dotnetdir = new System.IO.DirectoryInfo(GlobalFile.glbProject.Path);
                            System.IO.FileInfo[] dotnetfiles;
                            dotnetfiles = dotnetdir.GetFiles();
                            string remotePathPart;
                            remotePathPart = GlobalFile.glbProject.Path + System.IO.Path.DirectorySeparatorChar;
                            foreach (System.IO.FileInfo f in dotnetfiles)
                            {
                                bool NeedToCopy;
                                NeedToCopy = true;
                                bool noUserFile;
                                noUserFile = false;
                                if (System.IO.File.Exists(f.FullName))
                                {
                                    if (ChkOverwrite.Checked == false && remoteFiles is not null && remoteFiles.Count > 0)
                                    {
                                        int loopTo = remoteFiles.Count - 1;
                                        for (int i = 0; i <= loopTo; i++)
                                        {
                                            if (remoteFiles[i] is not null && remoteFiles[i].Name is not null && string.Equals(remoteFiles[i].Name, f.Name, StringComparison.OrdinalIgnoreCase))
                                            {
                                                if (CheckFile(xmlremoteInfo, remotePathPart, f.Name, crc32Table) == false)
                                                {
                                                    NeedToCopy = false;
                                                }
                                            }
                                        }
                                    }

                                    if (chkUserFiles.Checked == false)
                                    {
                                        foreach (string uf in vlist)
                                        {
                                            if (string.Equals(f.Name, uf, StringComparison.OrdinalIgnoreCase))
                                            {
                                                NeedToCopy = false;
                                                noUserFile = true;
                                                break;
                                            }
                                        }

                                        // Check for custom user files
                                        if (f.Name.StartsWith("DBREPORT_", StringComparison.InvariantCultureIgnoreCase) && string.Compare(System.IO.Path.GetExtension(f.Name), ".ini") == 0)
                                        {
                                            NeedToCopy = false;
                                        }
                                        else if (f.Name.StartsWith("LOGVIEW_", StringComparison.InvariantCultureIgnoreCase) && string.Compare(System.IO.Path.GetExtension(f.Name), ".ini") == 0)
                                        {
                                            NeedToCopy = false;
                                        }
                                    }

                                    // Copy all files in root dir of project
                                    if (NeedToCopy && string.Compare(f.Name, "FileInfo.xml", StringComparison.OrdinalIgnoreCase) != 0)
                                    {
                                        _notification = f.Name;
                                        OnThreadSetOutput();
                                        if (UploadFileFTP(ref objFTPRequest, ftpserver + GlobalFile.glbProject.Projectname + "/" + f.Name, f.FullName))
                                        {
                                            _notificationStatus = TransmissionStatus.TransmissionStatus_OK;
                                        }
                                        else
                                        {
                                            llist.Add(f.Name);
                                            _notificationStatus = TransmissionStatus.TransmissionStatus_Failed;
                                        }

                                        OnThreadSetStatus();
                                    }
                                }
                            }

                            // Process subfolders

                            if (System.IO.Directory.Exists(System.IO.Path.Combine(GlobalFile.glbProject.Path, "FB")))
                            {
                                CreateFTPDirectory(ref objFTPRequest, ftpserver + GlobalFile.glbProject.Projectname + "/FB");
                                {
                                    var withBlock = new System.IO.DirectoryInfo(System.IO.Path.Combine(GlobalFile.glbProject.Path, "FB"));
                                    if (withBlock is not null)
                                    {
                                        System.IO.FileInfo[] dotnetfilesfb;
                                        dotnetfilesfb = withBlock.GetFiles();
                                        var remoteFilesFB = ListFTPDirectoryDetails(ref objFTPRequest, ftpserver + GlobalFile.glbProject.Projectname + "/FB");

                                        // Create directories..
                                        CreateFTPDirectory(ref objFTPRequest, ftpserver + GlobalFile.glbProject.Projectname + "/FB");

                                        if (dotnetfilesfb is not null && dotnetfilesfb.Length > 0)
                                        {
                                            string remotePathFB;
                                            foreach (System.IO.FileInfo f in dotnetfilesfb)
                                            {
                                                bool NeedToCopy;
                                                NeedToCopy = true;
                                                remotePathFB = System.IO.Path.Combine("FB", f.Name);
                                                if (ChkOverwrite.Checked == false && CheckFile(xmlremoteInfo, remotePathPart, remotePathFB, crc32Table) == false)
                                                {
                                                    NeedToCopy = false;
                                                }

                                                if (NeedToCopy == true)
                                                {
                                                    _notification = f.Name;
                                                    OnThreadSetOutput();
                                                    if (UploadFileFTP(ref objFTPRequest, ftpserver + GlobalFile.glbProject.Projectname + "/FB/" + f.Name, f.FullName))
                                                    {
                                                        _notificationStatus = TransmissionStatus.TransmissionStatus_OK;
                                                    }
                                                    else
                                                    {
                                                        llist.Add(@"FB\" + f.Name);
                                                        _notificationStatus = TransmissionStatus.TransmissionStatus_Failed;
                                                    }

                                                    OnThreadSetStatus();
                                                }
                                            }
                                        }

                                        dotnetfilesfb = null;
                                        remoteFilesFB = null;
                                    }
                                }
                            }

                            // Check if we need to upload set of symbols (Vissymbo)
                            if (System.IO.Directory.Exists(System.IO.Path.Combine(GlobalFile.glbProject.Path, "VISSYMBO")))
                            {
                                CreateFTPDirectory(ref objFTPRequest, ftpserver + GlobalFile.glbProject.Projectname + "/VISSYMBO");
                                {
                                    var withBlock = new System.IO.DirectoryInfo(System.IO.Path.Combine(GlobalFile.glbProject.Path, "VISSYMBO"));
                                    if (withBlock is not null)
                                    {
                                        var _directories = withBlock.GetDirectories();
                                        // Retrieve list of all used rotated symbols
                                        int[, ,] usedRotatedSymbols;
                                        usedRotatedSymbols = GlobalFile.GetUsedRotatedSymbols("");

                                        if (_directories is not null && _directories.Length > 0)
                                        {
                                            foreach (System.IO.DirectoryInfo d in _directories)
                                            {
                                                var _files = d.GetFiles();
                                                var remoteFilesFB = ListFTPDirectoryDetails(ref objFTPRequest, ftpserver + GlobalFile.glbProject.Projectname + "/VISSYMBO/" + d.Name);

                                                // Create directories..
                                                CreateFTPDirectory(ref objFTPRequest, ftpserver + GlobalFile.glbProject.Projectname + "/VISSYMBO/" + d.Name);
                                                if (_files is not null && _files.Length > 0)
                                                {
                                                    foreach (System.IO.FileInfo f in _files)
                                                    {
                                                        var fileExt = System.IO.Path.GetExtension(f.FullName);
                                                        if ((fileExt is not null) && (string.Equals(fileExt, ".png", StringComparison.OrdinalIgnoreCase) || string.Equals(fileExt, ".bmp", StringComparison.OrdinalIgnoreCase) || string.Equals(fileExt, ".gif", StringComparison.OrdinalIgnoreCase)))
                                                        {
                                                            bool NeedToCopy;
                                                            NeedToCopy = true;
                                                            if (ChkOverwrite.Checked == false && remoteFilesFB is not null && remoteFilesFB.Count > 0)
                                                            {
                                                                int loopTo1 = remoteFilesFB.Count - 1;
                                                                for (int i = 0; i <= loopTo1; i++)
                                                                {
                                                                    if (remoteFilesFB[i] is not null && remoteFilesFB[i].Name is not null && string.Equals(f.Name, remoteFilesFB[i].Name, StringComparison.OrdinalIgnoreCase))
                                                                    {
                                                                        {
                                                                            var remotePathVS = System.IO.Path.Combine("VISSYMBO", d.Name + @"\" + f.Name);
                                                                            if (CheckFile(xmlremoteInfo, remotePathPart, remotePathVS, crc32Table) == false)
                                                                            {
                                                                                NeedToCopy = false;
                                                                            }
                                                                        }
                                                                    }
                                                                }
                                                            }

                                                            if (NeedToCopy && usedRotatedSymbols is not null)
                                                            {
                                                                int setID = 0;
                                                                int symbolID = 0;
                                                                int rotID = 0;
                                                                if (int.TryParse(d.Name, out setID) && setID >= 0 && setID <= 99)
                                                                {
                                                                    string nameWithoutExtension = System.IO.Path.GetFileNameWithoutExtension(f.FullName);
                                                                    if (nameWithoutExtension.Contains("_"))
                                                                    {
                                                                        string[] tmpArr = nameWithoutExtension.Split('_');
                                                                        if (tmpArr is not null && tmpArr.Length == 2)
                                                                        {
                                                                            if (int.TryParse(tmpArr[0], out symbolID) && symbolID >= 0 && symbolID <= 99 && int.TryParse(tmpArr[1], out rotID))
                                                                            {
                                                                                switch (rotID)
                                                                                {
                                                                                    case 90:
                                                                                        {
                                                                                            rotID = 1;
                                                                                            break;
                                                                                        }

                                                                                    case 180:
                                                                                        {
                                                                                            rotID = 2;
                                                                                            break;
                                                                                        }

                                                                                    case 270:
                                                                                        {
                                                                                            rotID = 3;
                                                                                            break;
                                                                                        }

                                                                                    default:
                                                                                        {
                                                                                            rotID = 0;
                                                                                            break;
                                                                                        }
                                                                                }

                                                                                if (usedRotatedSymbols[setID, symbolID, rotID] == 0)
                                                                                {
                                                                                    NeedToCopy = false;
                                                                                }
                                                                            }
                                                                        }
                                                                    }
                                                                    else if (int.TryParse(nameWithoutExtension, out symbolID) && symbolID >= 0 && symbolID <= 99)
                                                                    {
                                                                        if (usedRotatedSymbols[setID, symbolID, 0] == 0)
                                                                        {
                                                                            NeedToCopy = false;
                                                                        }
                                                                    }
                                                                }
                                                            }

                                                            if (NeedToCopy == true)
                                                            {
                                                                _notification = f.Name;
                                                                OnThreadSetOutput();
                                                                if (UploadFileFTP(ref objFTPRequest, ftpserver + GlobalFile.glbProject.Projectname + "/VISSYMBO/" + d.Name + "/" + f.Name, f.FullName))
                                                                {
                                                                    _notificationStatus = TransmissionStatus.TransmissionStatus_OK;
                                                                }
                                                                else
                                                                {
                                                                    llist.Add(@"VISSYMBO\" + d.Name + @"\" + f.Name);
                                                                    _notificationStatus = TransmissionStatus.TransmissionStatus_Failed;
                                                                }

                                                                OnThreadSetStatus();
                                                            }
                                                        }
                                                    }
                                                }

                                                _files = null;
                                                remoteFilesFB = null;
                                            }
                                        }

                                        _directories = null;
                                        usedRotatedSymbols = null;
                                    }
                                }
                            }

                            if (GlobalFile.glbProject.useHTML != 0)
                            {
                                if (System.IO.Directory.Exists(System.IO.Path.Combine(GlobalFile.glbProject.Path, "HTML")))
                                {
                                    CreateFTPDirectory(ref objFTPRequest, ftpserver + GlobalFile.glbProject.Projectname + "/HTML");
                                    UploadDirectoryFTP(ref objFTPRequest, ftpserver + GlobalFile.glbProject.Projectname + @"/HTML", System.IO.Path.Combine(GlobalFile.glbProject.Path, "HTML"), ref llist, ref xmlremoteInfo, ref crc32Table, remotePathPart);
                                }
                            }
                        }
                    }
                    else
                    {
                        _notification = GlobalFile.Language.GetString("*frmsendToDevice_DotNetFolderMissing");
                        OnThreadSetOutput();
                        _notificationStatus = TransmissionStatus.TransmissionStatus_Warning;
                        OnThreadSetStatus();
                    }

                    // Check if we need to process/delete files in the remote directory...
                    // Check digest again and re-assign files
                    if (xmlremoteInfo is not null && xmlremoteInfo.HasChildNodes)
                    {
                        try
                        {
                            var ParentNode = xmlremoteInfo.DocumentElement;
                            System.Xml.XmlNode node = null;
                            foreach (System.Xml.XmlNode n in ParentNode.ChildNodes)
                            {
                                node = n["name"];
                                if (node is not null)
                                {
                                    string fName;
                                    fName = node.InnerText;
                                    if (string.Equals(System.IO.Path.GetExtension(fName), ".prj", StringComparison.OrdinalIgnoreCase) == false)
                                    {
                                        string fName2;
                                        fName2 = fName;
                                        string pathDir;
                                        string fullpathToLocalFile;
                                        pathDir = GlobalFile.glbProject.Path + System.IO.Path.DirectorySeparatorChar;
                                        fullpathToLocalFile = System.IO.Path.Combine(pathDir, fName2.Replace('\\', System.IO.Path.DirectorySeparatorChar));

                                        // Check if we reached a user file...
                                        var noUserFile = false;
                                        foreach (string uf in vlist)
                                        {
                                            if (string.Equals(fName2, uf, StringComparison.OrdinalIgnoreCase))
                                            {
                                                noUserFile = true;
                                                break;
                                            }
                                        }

                                        if (noUserFile)
                                        {
                                            continue;
                                        }

                                        if (fName2.StartsWith("DBREPORT_", StringComparison.InvariantCultureIgnoreCase) && string.Compare(System.IO.Path.GetExtension(fName2), ".ini") == 0)
                                        {
                                        }
                                        else if (System.IO.File.Exists(fullpathToLocalFile) == false)
                                        {
                                            _notification = GlobalFile.Language.GetString("*sendToDevice_delete") + " " + fName2;
                                            OnThreadSetOutput();
                                            if (DeleteFTPFile(ref objFTPRequest, ftpserver + GlobalFile.glbProject.Projectname + "/" + fName2))
                                            {
                                                _notificationStatus = TransmissionStatus.TransmissionStatus_OK;
                                            }
                                            else
                                            {
                                                _notificationStatus = TransmissionStatus.TransmissionStatus_Failed;
                                            }

                                            OnThreadSetStatus();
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
                    }

                    // ---------------------------

                    // Finally update the FileInfo.xml
                    {
                        string fileListFile;
                        fileListFile = System.IO.Path.Combine(GlobalFile.glbProject.Path, "FileInfo.xml");
                        if (fileListFile is not null && System.IO.File.Exists(fileListFile))
                        {
                            // If not all files were transferred..., we cannot update the FileInfo.XML
                            if (llist is not null && llist.Count > 0)
                                UpdateFileInfo(fileListFile, llist);
                            UploadFileFTP(ref objFTPRequest, ftpserver + GlobalFile.glbProject.Projectname + "/" + System.IO.Path.GetFileName(fileListFile), fileListFile);
                        }

                        fileListFile = null;
                    }
                    _notification = GlobalFile.Language.GetString("*sendToDevice_finished");
                    OnThreadSetOutput();
                    _notificationStatus = TransmissionStatus.TransmissionStatus_Info;
                    OnThreadSetStatus();

                    // Start with the process CALROZO
                    if (chkStartCALROZO.Checked)
                    {
                        _notification = GlobalFile.Language.GetString("*sendToDevice_startingCALROZO");
                        OnThreadSetOutput();
                        result = string.Empty;
                        if (isEmbeddedDevice == true)
                        {
                            // Start process CALROZO via telnet
                            result = sendTelnetCommand(TelnetCommand.StartCALROZO);
                        }
                        else
                        {
                            // Start process CALROZO via http
                            result = StarteVOKHTTP();
                        }

                        if (result == string.Empty)
                        {
                            _notificationStatus = TransmissionStatus.TransmissionStatus_OK;
                        }
                        else
                        {
                            _notificationStatus = TransmissionStatus.TransmissionStatus_Failed;
                            GlobalFile.WriteToErrorLog(result);
                        }

                        OnThreadSetStatus();
                        result = null;
                    }

                    ftpserver = null;
                }
            }
            catch (System.Threading.ThreadAbortException ex)
            {
                ProjectData.SetProjectError(ex);
                var threadEx = ex;
                _notification = GlobalFile.Language.GetString("*frmsendToDevice_TransmissionCanceledByUser");
                OnThreadSetOutput();
                _notificationStatus = TransmissionStatus.TransmissionStatus_Warning;
                OnThreadSetStatus();
                ProjectData.ClearProjectError();
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                var excep = ex;
                _notification = "UploadFilesToFTPServer(): " + excep.GetType().ToString();
                OnThreadSetOutput();
                _notificationStatus = TransmissionStatus.TransmissionStatus_Warning;
                OnThreadSetStatus();
                GlobalFile.WriteToErrorLog("UploadFilesToFTPServer(): \r\n" + excep.ToString());
                Interaction.MsgBox(excep.ToString(), MsgBoxStyle.OkOnly);
                ProjectData.ClearProjectError();
            }
            finally
            {
                if (objFTPReader != null)
                {
                    objFTPReader.Close();
                    objFTPReader.Dispose();
                    objFTPReader = null;
                }
                if (objFTPRequestStream != null)
                {
                    objFTPRequestStream.Close();
                    objFTPRequestStream.Dispose();
                    objFTPRequestStream = null;
                }
                if (objFTPResponse != null)
                {
                    objFTPResponse.Close();
                    objFTPResponse = null;
                }
            }
        }
    }
}
#pragma warning restore IDE0044, IDE0051, IDE0060, IDE1006
