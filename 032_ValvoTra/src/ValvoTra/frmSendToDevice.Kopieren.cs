/*
 * Copies a project and the application's runtime files into a folder the user picks, and handles
 * the data around a transfer: the StartProjekt entry of VisAMVOK.ini, crc values in an XML file
 * list, and the saved FTP server and user lists. CopyFilesToSelectedFolder drives the copy. It
 * calls adaptVOKINI first so the ini names the current project, then copies files and folders in a
 * fixed order. It reports each step through the shared _notification and _notificationStatus
 * fields and the OnThreadSetOutput and OnThreadSetStatus calls, and a failed single copy is logged
 * and reported without stopping the run. SaveFTPServers stores the current server last and
 * LoadFTPServers selects the last entry, so the two form a round trip through a UTF-16 file in the
 * project folder.
 */
using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
namespace ValvoTra
{
	public partial class frmSendToDevice : System.Windows.Forms.Form
	{
		#region Methods
		#region private methodes
		/// <summary>
		/// Sets the CRC values to 00000000 in the xml-file. FilesList which were changed
		/// will now be syncronized in the next project transfer.
		/// </summary>
		/// <param name="xmlPath">Path to xml-file</param>
		/// <param name="fileList">List with files</param>
		void UpdateFileInfo(string xmlPath, System.Collections.Generic.List<string> fileList)
		{
			// Nothing is done when the path is null or names no file, or when the list is null or
			// empty, and no message is shown in these cases.
			if ((xmlPath != null) && System.IO.File.Exists(xmlPath) && (fileList != null) && (fileList.Count > 0)) {
				System.Xml.XmlDocument xmlDoc = null;
				System.Xml.XmlNode xmlRootNode = null;
				System.Xml.XmlNode xmlNode = null;
				System.Xml.XmlNode xmlNodeCRC = null;
				// fileFound is set only when a crc node is really changed, so the file is written
				// back only then; a list whose names match no entry leaves the file untouched.
				bool fileFound = false;
				try {
					xmlDoc = new System.Xml.XmlDocument();
					xmlDoc.Load(xmlPath);
					if ((xmlDoc != null) && xmlDoc.HasChildNodes) {
						// The document element is searched, so a leading XML declaration or
						// comment node is not taken as the root.
						xmlRootNode = xmlDoc.DocumentElement;
						if ((xmlRootNode != null) && xmlRootNode.HasChildNodes) {
							foreach (string csFileName in fileList) {
								// Null and empty names are skipped; the comparison is binary, so a
								// name made of blanks is still searched for.
								if ((csFileName != null) && !Operators.CompareString(csFileName, string.Empty, false).Equals(0)) {
									foreach (System.Xml.XmlNode xmlChild in xmlRootNode.ChildNodes) {
										if (xmlChild != null) {
											// The indexer returns the first child element called
											// name, so each entry is expected to hold name and crc
											// as direct child elements.
											xmlNode = xmlChild["name"];
											if ((xmlNode != null) && (string.Compare(csFileName, xmlNode.InnerText, true) == 0)) {
												xmlNodeCRC = xmlChild["crc"];
												if (xmlNodeCRC != null) {
													xmlNodeCRC.InnerText = "00000000";
													fileFound = true;
												}
												// The search ends at the first entry whose name
												// matches, even when that entry has no crc element,
												// so a later entry with the same name is never
												// reset.
												break;
											}
										}
									}
								}
							}
						}
						if (fileFound) {
							xmlDoc.Save(xmlPath);
						}
					}
				} catch (Exception exc) {
					// A failed load or save, such as malformed XML, is logged and shown in a
					// warning box, and the method then returns normally.
					ProjectData.SetProjectError(exc);
					Exception exception = exc;
					GlobalFile.WriteToErrorLog(exception.ToString());
					Interaction.MsgBox(exception.Message, Microsoft.VisualBasic.MsgBoxStyle.Exclamation, null);
					ProjectData.ClearProjectError();
				}
				finally {
					xmlDoc = null;
					xmlRootNode = null;
					xmlNode = null;
					xmlNodeCRC = null;
				}
			}
		}

		private string StripFilename(string strFullName)
		{
			// InStrRev gives the 1-based position of the last backslash and Substring takes it as
			// a 0-based start, so the text after it is returned: for C:\p\a.txt the last backslash
			// is at position 5 and Substring(5) gives a.txt.
			if (Strings.InStrRev(strFullName, "\\", -1, Microsoft.VisualBasic.CompareMethod.Binary) > 0) {
				return strFullName.Substring(Strings.InStrRev(strFullName, "\\", -1, Microsoft.VisualBasic.CompareMethod.Binary));
			} else {
				// With no backslash the last slash is used; with neither, InStrRev returns 0 and
				// the whole string comes back.
				return strFullName.Substring(Strings.InStrRev(strFullName, "/", -1, Microsoft.VisualBasic.CompareMethod.Binary));
			}
		}

		/// <summary>
		/// Runs the copy for the option chosen by rdbAll or rdbProjectFilesOnly into the folder in
		/// txtOtherFolder; with neither checked only the ini is adapted. Each step puts its text
		/// into _notification before OnThreadSetOutput and its result into _notificationStatus
		/// before OnThreadSetStatus, so each output line is followed by one status.
		/// </summary>
		private void CopyFilesToSelectedFolder()
		{
			try {
				// The ini is adapted first so its StartProjekt entry names the current project;
				// the same call is made again later to get the path for copying.
				adaptVOKINI();
				if (rdbAll.Checked) {
					// Project data goes into a subfolder named after the project, while the
					// project file, ini, module files and program files go to the chosen folder
					// itself.
					if (!System.IO.Directory.Exists(System.IO.Path.Combine(txtOtherFolder.Text, GlobalFile.glbProject.Projectname))) {
						_notification = GlobalFile.Language.GetString("*sendToDevice_creatingDir") + " " + System.IO.Path.Combine(txtOtherFolder.Text, GlobalFile.glbProject.Projectname);
						OnThreadSetOutput();
						try {
							System.IO.Directory.CreateDirectory(System.IO.Path.Combine(txtOtherFolder.Text, GlobalFile.glbProject.Projectname));
							_notificationStatus = TransmissionStatus.TransmissionStatus_OK;
						} catch (Exception ex) {
							// A failure here is logged and shown as Failed and the run goes on, so
							// each later copy into the missing subfolder fails on its own.
							ProjectData.SetProjectError(ex);
							Exception exc = ex;
							_notificationStatus = TransmissionStatus.TransmissionStatus_Failed;
							GlobalFile.WriteToErrorLog(exc.ToString());
							ProjectData.ClearProjectError();
						}
						OnThreadSetStatus();
					}
					// Skipped without any output when the file is not in the application folder.
					if (System.IO.File.Exists(System.IO.Path.Combine(GlobalFile.AppPath, "KillCALROZO.exe"))) {
						_notification = GlobalFile.Language.GetString("*sendToDevice_sendFile") + " KillCALROZO.exe";
						OnThreadSetOutput();
						try {
							System.IO.File.Copy(GlobalFile.AppPath + "KillCALROZO.exe", System.IO.Path.Combine(txtOtherFolder.Text, "KillCALROZO.exe"), true);
							_notificationStatus = TransmissionStatus.TransmissionStatus_OK;
						} catch (Exception ex) {
							ProjectData.SetProjectError(ex);
							Exception exc = ex;
							_notificationStatus = TransmissionStatus.TransmissionStatus_Failed;
							GlobalFile.WriteToErrorLog(exc.ToString());
							ProjectData.ClearProjectError();
						}
						OnThreadSetStatus();
					}
					// GetFiles throws when the project has no DotNet folder, which jumps to the
					// outer catch and ends the run with the general warning. Subfolders such as FB
					// and VISSYMBO are not listed here; they are copied as whole folders below.
					string[] filesInDotNet = System.IO.Directory.GetFiles(GlobalFile.glbProject.Path + "\\DotNet");
					// One module file per used index is collected now and copied later to the
					// chosen folder itself, e.g. two used indexes give two paths in the
					// application folder.
					System.Collections.Generic.List<int> lstUsedVKMs = Channel.GetUsedVKMs();
					System.Collections.Generic.List<string> lstFilesToTransfer = new System.Collections.Generic.List<string>();
					foreach (int dranetraIndex in lstUsedVKMs) {
						lstFilesToTransfer.Add(System.IO.Path.Combine(GlobalFile.AppPath, Channel.getDRANETRAFilenameDotNet(dranetraIndex)));
					}
					lstUsedVKMs = null;
					string[] arrDotNetFiles = filesInDotNet;
					for (int i = 0; i < arrDotNetFiles.Length; i++) {
						string fileToSend = arrDotNetFiles[i];
						if (System.IO.File.Exists(fileToSend)) {
							_notification = GlobalFile.Language.GetString("*sendToDevice_sendFile") + " " + System.IO.Path.GetFileName(fileToSend);
							OnThreadSetOutput();
							try {
								System.IO.File.Copy(fileToSend, System.IO.Path.Combine(txtOtherFolder.Text + "\\" + GlobalFile.glbProject.Projectname, System.IO.Path.GetFileName(fileToSend)), true);
								_notificationStatus = TransmissionStatus.TransmissionStatus_OK;
							} catch (Exception ex) {
								ProjectData.SetProjectError(ex);
								Exception exc = ex;
								_notificationStatus = TransmissionStatus.TransmissionStatus_Failed;
								GlobalFile.WriteToErrorLog(exc.ToString());
								ProjectData.ClearProjectError();
							}
							OnThreadSetStatus();
						}
					}
					// copyDir reports success only as a bool, so when it returns false this step
					// shows Failed without a log entry here.
					if (System.IO.Directory.Exists(System.IO.Path.Combine(GlobalFile.glbProject.Path, "DotNet\\FB"))) {
						_notification = GlobalFile.Language.GetString("*sendToDevice_sendFBs");
						OnThreadSetOutput();
						string oldDir = System.IO.Path.Combine(GlobalFile.glbProject.Path, "DotNet\\FB");
						string newDir = System.IO.Path.Combine(txtOtherFolder.Text, GlobalFile.glbProject.Projectname + "\\FB");
						if (GlobalFile.copyDir(oldDir, newDir)) {
							_notificationStatus = TransmissionStatus.TransmissionStatus_OK;
						} else {
							_notificationStatus = TransmissionStatus.TransmissionStatus_Failed;
						}
						OnThreadSetStatus();
						oldDir = null;
						newDir = null;
					}
					if (System.IO.Directory.Exists(System.IO.Path.Combine(GlobalFile.glbProject.Path, "DotNet\\VISSYMBO"))) {
						_notification = GlobalFile.Language.GetString("*sendToDevice_sendSymbols");
						OnThreadSetOutput();
						string oldDir = System.IO.Path.Combine(GlobalFile.glbProject.Path, "DotNet\\VISSYMBO");
						string newDir = System.IO.Path.Combine(txtOtherFolder.Text, GlobalFile.glbProject.Projectname + "\\VISSYMBO");
						if (GlobalFile.copyDir(oldDir, newDir)) {
							_notificationStatus = TransmissionStatus.TransmissionStatus_OK;
						} else {
							_notificationStatus = TransmissionStatus.TransmissionStatus_Failed;
						}
						OnThreadSetStatus();
						oldDir = null;
						newDir = null;
					}
					_notification = GlobalFile.Language.GetString("*sendToDevice_sendFile") + " " + System.IO.Path.GetFileName(GlobalFile.glbProject.Filename);
					OnThreadSetOutput();
					try {
						System.IO.File.Copy(GlobalFile.glbProject.Filename, System.IO.Path.Combine(txtOtherFolder.Text, System.IO.Path.GetFileName(GlobalFile.glbProject.Filename)), true);
						_notificationStatus = TransmissionStatus.TransmissionStatus_OK;
					} catch (Exception ex) {
						ProjectData.SetProjectError(ex);
						Exception exc = ex;
						_notificationStatus = TransmissionStatus.TransmissionStatus_Failed;
						GlobalFile.WriteToErrorLog(exc.ToString());
						ProjectData.ClearProjectError();
					}
					OnThreadSetStatus();
					// The second call rewrites the ini again and returns its path, or an empty
					// string when no ini was found or handling it failed; File.Exists is false for
					// the empty string, so the step is then skipped.
					string strLanneTecCALROZO = adaptVOKINI();
					if (System.IO.File.Exists(strLanneTecCALROZO)) {
						_notification = GlobalFile.Language.GetString("*sendToDevice_sendFile") + " " + System.IO.Path.GetFileName(strLanneTecCALROZO);
						OnThreadSetOutput();
						try {
							System.IO.File.Copy(strLanneTecCALROZO, System.IO.Path.Combine(txtOtherFolder.Text, System.IO.Path.GetFileName(strLanneTecCALROZO)), true);
							_notificationStatus = TransmissionStatus.TransmissionStatus_OK;
						} catch (Exception ex) {
							ProjectData.SetProjectError(ex);
							Exception exc = ex;
							_notificationStatus = TransmissionStatus.TransmissionStatus_Failed;
							GlobalFile.WriteToErrorLog(exc.ToString());
							ProjectData.ClearProjectError();
						}
						OnThreadSetStatus();
					}
					strLanneTecCALROZO = null;
					// A failed module copy shows a Failed status for that file, and the loop
					// carries on.
					foreach (string dotnetFilepath in lstFilesToTransfer) {
						if (System.IO.File.Exists(dotnetFilepath)) {
							_notification = GlobalFile.Language.GetString("*sendToDevice_sendFile") + " " + System.IO.Path.GetFileName(dotnetFilepath);
							OnThreadSetOutput();
							try {
								System.IO.File.Copy(dotnetFilepath, System.IO.Path.Combine(txtOtherFolder.Text, System.IO.Path.GetFileName(dotnetFilepath)), true);
								_notificationStatus = TransmissionStatus.TransmissionStatus_OK;
							} catch (Exception ex) {
								ProjectData.SetProjectError(ex);
								Exception exc = ex;
								_notificationStatus = TransmissionStatus.TransmissionStatus_Failed;
								GlobalFile.WriteToErrorLog(exc.ToString());
								ProjectData.ClearProjectError();
							}
							OnThreadSetStatus();
						}
					}
					// These ten application files are copied without an existence check, so a
					// missing one shows as Failed; KillCALROZO.exe is among them and is copied to
					// the same place again.
					string[] arrExecutableFiles = new string[10] { System.IO.Path.Combine(GlobalFile.AppPath, "VOKPLUS.exe"), System.IO.Path.Combine(GlobalFile.AppPath, "ScriptingInterfaces.dll"), System.IO.Path.Combine(GlobalFile.AppPath, "FB_Interfaces.dll"), System.IO.Path.Combine(GlobalFile.AppPath, "OpenNETCF.dll"), System.IO.Path.Combine(GlobalFile.AppPath, "utility.dll"), System.IO.Path.Combine(GlobalFile.AppPath, "Schnittstellen.dll"), System.IO.Path.Combine(GlobalFile.AppPath, "locale.ini"), System.IO.Path.Combine(GlobalFile.AppPath, "KillCALROZO.exe"), System.IO.Path.Combine(GlobalFile.AppPath, "Dart.SNMP.CF20.dll"), System.IO.Path.Combine(GlobalFile.AppPath, "NetInfo.exe") };
					foreach (string exeFilepath in arrExecutableFiles) {
						_notification = GlobalFile.Language.GetString("*sendToDevice_sendFile") + " " + System.IO.Path.GetFileName(exeFilepath);
						OnThreadSetOutput();
						try {
							System.IO.File.Copy(exeFilepath, System.IO.Path.Combine(txtOtherFolder.Text, System.IO.Path.GetFileName(exeFilepath)), true);
							_notificationStatus = TransmissionStatus.TransmissionStatus_OK;
						} catch (Exception ex) {
							ProjectData.SetProjectError(ex);
							Exception exc = ex;
							_notificationStatus = TransmissionStatus.TransmissionStatus_Failed;
							GlobalFile.WriteToErrorLog(exc.ToString());
							ProjectData.ClearProjectError();
						}
						OnThreadSetStatus();
					}
					arrExecutableFiles = null;
					// The closing line is reported with the Info status, whatever the single steps
					// returned.
					_notification = GlobalFile.Language.GetString("*sendToDevice_finished");
					OnThreadSetOutput();
					_notificationStatus = TransmissionStatus.TransmissionStatus_Info;
					OnThreadSetStatus();
				} else if (rdbProjectFilesOnly.Checked) {
					if (!System.IO.Directory.Exists(System.IO.Path.Combine(txtOtherFolder.Text, GlobalFile.glbProject.Projectname))) {
						_notification = GlobalFile.Language.GetString("*sendToDevice_creatingDir") + " " + System.IO.Path.Combine(txtOtherFolder.Text, GlobalFile.glbProject.Projectname);
						OnThreadSetOutput();
						try {
							System.IO.Directory.CreateDirectory(System.IO.Path.Combine(txtOtherFolder.Text, GlobalFile.glbProject.Projectname));
							_notificationStatus = TransmissionStatus.TransmissionStatus_OK;
						} catch (Exception ex) {
							ProjectData.SetProjectError(ex);
							Exception exc = ex;
							_notificationStatus = TransmissionStatus.TransmissionStatus_Failed;
							GlobalFile.WriteToErrorLog(exc.ToString());
							ProjectData.ClearProjectError();
						}
						OnThreadSetStatus();
					}
					if (System.IO.File.Exists(System.IO.Path.Combine(GlobalFile.AppPath, "KillCALROZO.exe"))) {
						_notification = GlobalFile.Language.GetString("*sendToDevice_sendFile") + " KillCALROZO.exe";
						OnThreadSetOutput();
						try {
							System.IO.File.Copy(GlobalFile.AppPath + "KillCALROZO.exe", System.IO.Path.Combine(txtOtherFolder.Text, "KillCALROZO.exe"), true);
							_notificationStatus = TransmissionStatus.TransmissionStatus_OK;
						} catch (Exception ex) {
							ProjectData.SetProjectError(ex);
							Exception exc = ex;
							_notificationStatus = TransmissionStatus.TransmissionStatus_Failed;
							GlobalFile.WriteToErrorLog(exc.ToString());
							ProjectData.ClearProjectError();
						}
						OnThreadSetStatus();
					}
					// As above, a project without a DotNet folder ends the run here through the
					// outer catch.
					string[] filesInDotNet = System.IO.Directory.GetFiles(System.IO.Path.Combine(GlobalFile.glbProject.Path, "DotNet"));
					foreach (string FileSource in filesInDotNet) {
						if (System.IO.File.Exists(FileSource)) {
							_notification = GlobalFile.Language.GetString("*sendToDevice_sendFile") + " " + System.IO.Path.GetFileName(FileSource);
							OnThreadSetOutput();
							try {
								System.IO.File.Copy(FileSource, System.IO.Path.Combine(txtOtherFolder.Text + "\\" + GlobalFile.glbProject.Projectname, System.IO.Path.GetFileName(FileSource)), true);
								_notificationStatus = TransmissionStatus.TransmissionStatus_OK;
							} catch (Exception ex) {
								ProjectData.SetProjectError(ex);
								Exception exc = ex;
								_notificationStatus = TransmissionStatus.TransmissionStatus_Failed;
								GlobalFile.WriteToErrorLog(exc.ToString());
								ProjectData.ClearProjectError();
							}
							OnThreadSetStatus();
						}
					}
					if (System.IO.Directory.Exists(System.IO.Path.Combine(GlobalFile.glbProject.Path, "DotNet\\VISSYMBO"))) {
						_notification = GlobalFile.Language.GetString("*sendToDevice_sendSymbols");
						OnThreadSetOutput();
						string oldDir = System.IO.Path.Combine(GlobalFile.glbProject.Path, "DotNet\\VISSYMBO");
						string newDir = System.IO.Path.Combine(txtOtherFolder.Text, GlobalFile.glbProject.Projectname + "\\VISSYMBO");
						if (GlobalFile.copyDir(oldDir, newDir)) {
							_notificationStatus = TransmissionStatus.TransmissionStatus_OK;
						} else {
							_notificationStatus = TransmissionStatus.TransmissionStatus_Failed;
						}
						OnThreadSetStatus();
						oldDir = null;
						newDir = null;
					}
					_notification = GlobalFile.Language.GetString("*sendToDevice_sendFile") + System.IO.Path.GetFileName(GlobalFile.glbProject.Filename);
					OnThreadSetOutput();
					try {
						System.IO.File.Copy(GlobalFile.glbProject.Filename, System.IO.Path.Combine(txtOtherFolder.Text, System.IO.Path.GetFileName(GlobalFile.glbProject.Filename)), true);
						_notificationStatus = TransmissionStatus.TransmissionStatus_OK;
					} catch (Exception ex) {
						ProjectData.SetProjectError(ex);
						Exception exc = ex;
						_notificationStatus = TransmissionStatus.TransmissionStatus_Failed;
						GlobalFile.WriteToErrorLog(exc.ToString());
						ProjectData.ClearProjectError();
					}
					OnThreadSetStatus();
					string strLanneTecCALROZO = adaptVOKINI();
					if (System.IO.File.Exists(strLanneTecCALROZO)) {
						// The message names VisAMVOK.ini directly, which is the only file name
						// adaptVOKINI returns.
						_notification = GlobalFile.Language.GetString("*sendToDevice_sendFile") + " VisAMVOK.ini";
						OnThreadSetOutput();
						try {
							System.IO.File.Copy(strLanneTecCALROZO, System.IO.Path.Combine(txtOtherFolder.Text, System.IO.Path.GetFileName(strLanneTecCALROZO)), true);
							_notificationStatus = TransmissionStatus.TransmissionStatus_OK;
						} catch (Exception ex) {
							ProjectData.SetProjectError(ex);
							Exception exc = ex;
							_notificationStatus = TransmissionStatus.TransmissionStatus_Failed;
							GlobalFile.WriteToErrorLog(exc.ToString());
							ProjectData.ClearProjectError();
						}
						OnThreadSetStatus();
					}
					strLanneTecCALROZO = null;
					_notification = GlobalFile.Language.GetString("*sendToDevice_finished");
					OnThreadSetOutput();
					_notificationStatus = TransmissionStatus.TransmissionStatus_Info;
					OnThreadSetStatus();
				}
			} catch (System.Threading.ThreadAbortException ex) {
				ProjectData.SetProjectError(ex);
				System.Threading.ThreadAbortException abortException = ex;
				_notification = GlobalFile.Language.GetString("*frmsendToDevice_TransmissionCanceledByUser");
				OnThreadSetOutput();
				_notificationStatus = TransmissionStatus.TransmissionStatus_Warning;
				OnThreadSetStatus();
				ProjectData.ClearProjectError();
			} catch (Exception ex) {
				ProjectData.SetProjectError(ex);
				Exception exc = ex;
				_notification = GlobalFile.Language.GetString("*sendToDevice_ErrorsOccured");
				OnThreadSetOutput();
				_notificationStatus = TransmissionStatus.TransmissionStatus_Warning;
				OnThreadSetStatus();
				GlobalFile.WriteToErrorLog(exc.ToString());
				ProjectData.ClearProjectError();
			}
		}

		private void btnChooseDir_Click(object sender, System.EventArgs e)
		{
			// Cancelling the dialog leaves the folder text as it was.
			System.Windows.Forms.FolderBrowserDialog dialogCopyAll = new System.Windows.Forms.FolderBrowserDialog();
			if (dialogCopyAll.ShowDialog() == System.Windows.Forms.DialogResult.OK) {
				txtOtherFolder.Text = dialogCopyAll.SelectedPath;
			}
		}

		/// <summary>
		/// Starts the runtime from the given folder only when CALROZO.exe is there. Otherwise nothing
		/// happens. The Process object is not awaited or disposed.
		/// </summary>
		private void startCALROZO(string path)
		{
			if (System.IO.File.Exists(System.IO.Path.Combine(path, "CALROZO.exe"))) {
				System.Diagnostics.Process objProcess = new System.Diagnostics.Process();
				System.Diagnostics.ProcessStartInfo objInfo = objProcess.StartInfo;
				objInfo.FileName = System.IO.Path.Combine(path, "CALROZO.exe");
				objInfo.CreateNoWindow = true;
				objInfo = null;
				objProcess.Start();
			}
		}

		/// <summary>
		/// Looks for VisAMVOK.ini first in the project folder and then in the application folder,
		/// sets its StartProjekt value to the current project name, writes it back and returns its
		/// path. The result is an empty string when no ini exists or an error occurs, which callers
		/// catch with File.Exists.
		/// </summary>
		private string adaptVOKINI()
		{
			string strVKIni = null;
			string strConfiguration = null;
			string[] strArrConfigurationLines = null;
			System.IO.FileStream fileIni = null;
			byte[] byPasswordFile = null;
			bool boolProjectSet = false;
			try {
				// check for ini
				if (System.IO.File.Exists(System.IO.Path.Combine(GlobalFile.glbProject.Path, "VisAMVOK.ini"))) {
					strVKIni = System.IO.Path.Combine(GlobalFile.glbProject.Path, "VisAMVOK.ini");
				} else if (System.IO.File.Exists(System.IO.Path.Combine(GlobalFile.AppPath, "VisAMVOK.ini"))) {
					strVKIni = System.IO.Path.Combine(GlobalFile.AppPath, "VisAMVOK.ini");
				} else {
					strVKIni = string.Empty;
				}
				// read ini
				if (((strVKIni != null) && !Operators.CompareString(strVKIni, string.Empty, false).Equals(0)) && System.IO.File.Exists(strVKIni)) {
					fileIni = new System.IO.FileStream(strVKIni, System.IO.FileMode.Open, System.IO.FileAccess.Read);
					// An empty file is not rewritten and gets no StartProjekt entry, but its path
					// is still returned.
					if (fileIni.Length > 0) {
						byPasswordFile = new byte[Conversions.ToInteger(fileIni.Length - 1L) + 1];
						fileIni.Read(byPasswordFile, 0, Conversions.ToInteger(fileIni.Length));
						fileIni.Close();
						fileIni.Dispose();
						fileIni = null;
						// Decoding here and encoding below both use the default code page, so text
						// outside the changed line is written back with the same encoding.
						strConfiguration = System.Text.Encoding.Default.GetString(byPasswordFile);
						byPasswordFile = null;
						if ((strConfiguration != null) && !Operators.CompareString(strConfiguration, string.Empty, false).Equals(0)) {
							// Lines are split on LF, so that a file written here before (LF on Mono)
							// is read by lines too. A CR before it is removed by the Trim.
							strArrConfigurationLines = strConfiguration.Split('\n');
							strConfiguration = null;
							// # set project path
							if ((strArrConfigurationLines != null) && (strArrConfigurationLines.Length > 0)) {
								for (int i = 0, loopTo = strArrConfigurationLines.Length - 1; i <= loopTo; i++) {
									// Each line that contains the key, even with text before it,
									// is cut after its first = and given the project name:
									// StartProjekt=Old followed by CR is cut to StartProjekt= (13
									// characters) and becomes StartProjekt=Demo for a project
									// Demo, so the CR is dropped as well.
									if (strArrConfigurationLines[i].Contains("StartProjekt=")) {
										strArrConfigurationLines[i] = strArrConfigurationLines[i].Substring(0, strArrConfigurationLines[i].IndexOf("=") + 1);
										{
											var withBlock = strArrConfigurationLines;
											var argi = i;
											withBlock[argi] = withBlock[argi] + GlobalFile.glbProject.Projectname;
										}
										boolProjectSet = true;
									}
								}
								System.Text.StringBuilder strNewConfiguration = new System.Text.StringBuilder();
								for (int j = 0, loopTo1 = strArrConfigurationLines.Length - 1; j <= loopTo1; j++) {
									if (strArrConfigurationLines[j] != null) {
										// Each line is trimmed and written again with AppendLine
										// (CRLF, LF on Mono). Indentation is lost, and the trailing
										// fragment after the last LF becomes an empty line.
										strNewConfiguration.AppendLine(strArrConfigurationLines[j].Trim());
									}
								}
								// With no such line anywhere, a new [Projekt] section holding the
								// key is appended at the end of the file.
								if (!boolProjectSet) {
									strNewConfiguration.AppendLine("[Projekt]");
									strNewConfiguration.AppendLine("StartProjekt=" + GlobalFile.glbProject.Projectname);
								}
								strConfiguration = strNewConfiguration.ToString();
								strNewConfiguration = null;
								byPasswordFile = System.Text.Encoding.Default.GetBytes(strConfiguration);
								// FileMode.Create empties the file before the new text is written.
								fileIni = new System.IO.FileStream(strVKIni, System.IO.FileMode.Create, System.IO.FileAccess.Write);
								fileIni.Write(byPasswordFile, 0, byPasswordFile.Length);
								fileIni.Close();
								fileIni.Dispose();
								fileIni = null;
								byPasswordFile = null;
							}
						}
					}
				}
			} catch (Exception exc) {
				ProjectData.SetProjectError(exc);
				Exception exception = exc;
				// On error the path is cleared so the caller skips copying the ini, and the full
				// exception text is shown.
				strVKIni = string.Empty;
				GlobalFile.WriteToErrorLog(exception.ToString());
				Interaction.MsgBox(exception.ToString(), Microsoft.VisualBasic.MsgBoxStyle.OkOnly, null);
				ProjectData.ClearProjectError();
			} finally {
				strConfiguration = null;
				byPasswordFile = null;
				strArrConfigurationLines = null;
				// Closes a stream left open when reading or writing threw.
				if (fileIni != null) {
					fileIni.Close();
					fileIni.Dispose();
					fileIni = null;
				}
			}
			if (strVKIni == null) {
				return string.Empty;
			} else {
				return strVKIni;
			}
		}

		/// <summary>
		/// Enables the runtime start and stop controls on the ActiveSync and FTP tabs and disables
		/// them on the folder tab; project compare is enabled only on the FTP tab. A tab with any
		/// other name leaves all four controls as they are.
		/// </summary>
		private void tabMethod_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			string name = ((System.Windows.Forms.TabControl)sender).SelectedTab.Name;

			if (Operators.CompareString(name, "tabActiveSync", false).Equals(0)) {
				chkStartCALROZO.Enabled = true;
				btnKillCALROZO.Enabled = true;
				btnStartCALROZO.Enabled = true;
				btnCompareProject.Enabled = false;
			} else if (Operators.CompareString(name, "tabFTP", false).Equals(0)) {
				chkStartCALROZO.Enabled = true;
				btnKillCALROZO.Enabled = true;
				btnStartCALROZO.Enabled = true;
				btnCompareProject.Enabled = true;
			} else if (Operators.CompareString(name, "tabOtherDevice", false).Equals(0)) {
				chkStartCALROZO.Enabled = false;
				btnKillCALROZO.Enabled = false;
				btnStartCALROZO.Enabled = false;
				btnCompareProject.Enabled = false;
			}
		}

		/// <summary>
		/// Writes the server combo's entries to FTPServerList in the project folder as UTF-16 text,
		/// one per line, after moving the entry in the text box to the end of the list, so
		/// LoadFTPServers later selects the server last used.
		/// </summary>
		private void SaveFTPServers()
		{
			try {
				string strPath = System.IO.Path.Combine(GlobalFile.glbProject.Path, "FTPServerList");
				System.IO.FileStream SaveFile = new System.IO.FileStream(strPath, System.IO.FileMode.Create, System.IO.FileAccess.Write);
				var withBlock = cmbFTP_Server;
				string strEntry = withBlock.Text;
				// Removing before adding keeps one copy of the current text; a text not yet in the
				// list is simply added, and an empty text is added too but skipped when writing.
				withBlock.Items.Remove(strEntry);
				withBlock.Items.Add(strEntry);
				withBlock = null;
				for (int i = 0, loopTo = cmbFTP_Server.Items.Count - 1; i <= loopTo; i++) {
					if (cmbFTP_Server.Items[i] != null) {
						string strComboBoxText = cmbFTP_Server.Items[i].ToString().Trim();
						// Blank entries are skipped, while a written entry keeps its own spaces,
						// which LoadFTPServers trims.
						if (!Operators.CompareString(strComboBoxText, string.Empty, false).Equals(0)) {
							byte[] write = System.Text.Encoding.Unicode.GetBytes(cmbFTP_Server.Items[i].ToString() + "\r\n");
							SaveFile.Write(write, 0, write.Length);
						}
					}
				}
				SaveFile.Close();
				SaveFile.Dispose();
				SaveFile = null;
				strPath = null;
				strEntry = null;
			} catch (Exception exc) {
				ProjectData.SetProjectError(exc);
				Exception exception = exc;
				GlobalFile.WriteToErrorLog(exception.ToString());
				Interaction.MsgBox(exception.ToString(), Microsoft.VisualBasic.MsgBoxStyle.OkOnly, null);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Adds the saved entries to the server combo after any it already holds and selects the
		/// last one; with no file the list is left unchanged.
		/// </summary>
		private void LoadFTPServers()
		{
			try {
				string strPath = System.IO.Path.Combine(GlobalFile.glbProject.Path, "FTPServerList");
				if (System.IO.File.Exists(strPath)) {
					System.IO.FileStream Datei = new System.IO.FileStream(strPath, System.IO.FileMode.Open, System.IO.FileAccess.Read);
					byte[] lesen = new byte[Conversions.ToInteger(Datei.Length - 1L) + 1];
					Datei.Read(lesen, 0, lesen.Length);
					Datei.Close();
					Datei.Dispose();
					Datei = null;
					// GetBytes in the save methods writes no byte-order mark, so the bytes are
					// decoded straight as UTF-16 little-endian.
					string strEntries = System.Text.Encoding.Unicode.GetString(lesen);
					lesen = null;
					// Splitting on CR leaves the LF at the start of the next piece, which Trim
					// removes: a CR LF b CR LF gives a, LF b and LF, read as a, b and an empty
					// entry that is skipped.
					string[] arrEntries = strEntries.Split('\r');
					strEntries = null;
					if (arrEntries != null) {
						foreach (string entry in arrEntries) {
							string strComboBoxText = entry.Trim();
							// Entries already in the list are not added again.
							if (!Operators.CompareString(strComboBoxText, string.Empty, false).Equals(0) && !cmbFTP_Server.Items.Contains(strComboBoxText)) {
								cmbFTP_Server.Items.Add(strComboBoxText);
							}
						}
					}
					if ((cmbFTP_Server.Items != null) && (cmbFTP_Server.Items.Count > 0)) {
						cmbFTP_Server.SelectedIndex = cmbFTP_Server.Items.Count - 1;
					}
					arrEntries = null;
				}
				strPath = null;
			} catch (Exception exc) {
				ProjectData.SetProjectError(exc);
				Exception exception = exc;
				GlobalFile.WriteToErrorLog(exception.ToString());
				Interaction.MsgBox(exception.ToString(), Microsoft.VisualBasic.MsgBoxStyle.OkOnly, null);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Writes the user combo's entries to FTPUserList in the same format as the server list,
		/// but the text in the box is not added first, so only entries already in the list are
		/// saved.
		/// </summary>
		private void SaveFTPUsers()
		{
			try {
				string strPath = System.IO.Path.Combine(GlobalFile.glbProject.Path, "FTPUserList");
				System.IO.FileStream SaveFile = new System.IO.FileStream(strPath, System.IO.FileMode.Create, System.IO.FileAccess.Write);
				for (int i = 0, loopTo = cmbFTP_User.Items.Count - 1; i <= loopTo; i++) {
					if (cmbFTP_User.Items[i] != null) {
						string strComboBoxText = cmbFTP_User.Items[i].ToString().Trim();
						if (!Operators.CompareString(strComboBoxText, string.Empty, false).Equals(0)) {
							byte[] write = System.Text.Encoding.Unicode.GetBytes(cmbFTP_User.Items[i].ToString() + "\r\n");
							SaveFile.Write(write, 0, write.Length);
						}
					}
				}
				SaveFile.Close();
				SaveFile.Dispose();
				SaveFile = null;
				strPath = null;
			} catch (Exception exc) {
				ProjectData.SetProjectError(exc);
				Exception exception = exc;
				GlobalFile.WriteToErrorLog(exception.ToString());
				Interaction.MsgBox(exception.ToString(), Microsoft.VisualBasic.MsgBoxStyle.OkOnly, null);
				ProjectData.ClearProjectError();
			}
		}
		#endregion private methodes
		#endregion Methods
	}
}
