/*
 * Reads and writes XML manifests of files and fetches files and listings over FTP for the
 * device-transfer form. GenerateFileInfo and GenerateCALROZOFileInfo each build a document whose
 * root holds File_0, File_1 and so on, each with name, size and crc children. One counter numbers
 * every group of files, and a CRC table is built once and passed to every GetCRC32 call.
 * GetDirectoryFileInfos adds whole folder trees to the same document through ref parameters.
 * CheckFile reads such a manifest back and reports whether a local file differs from its entry.
 * DownloadFileFTP and ListFTPDirectoryDetails send passive, binary FTP requests without
 * keep-alive, using the form's proxy and credentials, and log failures rather than throw them.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Windows.Forms;


using System.Net;

namespace ValvoTra
	{
		public partial class frmSendToDevice : System.Windows.Forms.Form
			{
				/// <summary>
				/// Saves uri to localFilename and returns true unless an exception is raised, so a
				/// request that gives no response still returns true. The request is stored in
				/// wRequest and reset to null only when the try block finishes without an
				/// exception; after a failure wRequest still holds it.
				/// </summary>
				private bool DownloadFileFTP(ref System.Net.FtpWebRequest wRequest, string uri, string localFilename)
					{
						bool functionReturnValue = false;

						System.IO.Stream ftpStream = null;
						System.IO.Stream fileStream = null;
						System.Net.FtpWebResponse response = null;
						try
							{
								// Set before any work so that every path through the try block
								// reports success; only the catch turns it to false.
								functionReturnValue = true;
								wRequest = (System.Net.FtpWebRequest)System.Net.WebRequest.Create(uri);
								if (wRequest != null)
									{
										System.Net.FtpWebRequest es = wRequest;
										es.Proxy = GetProxy();
										es.Credentials = new System.Net.NetworkCredential(_ftpUser, _ftpPwd);
										// With KeepAlive off, the control connection closes after
										// this one transfer. UseBinary keeps the bytes unchanged,
										// and UsePassive makes the client open the data
										// connection.
										es.KeepAlive = false;
										es.Method = System.Net.WebRequestMethods.Ftp.DownloadFile;
										es.UseBinary = true;
										es.UsePassive = true;
										es = null;
										// GetResponse sends the request and throws on FTP errors
										// such as a failed login or a missing remote file, which
										// lands in the catch below.
										response = (System.Net.FtpWebResponse)wRequest.GetResponse();
										if (response != null)
											{
												ftpStream = response.GetResponseStream();
												// The local file is created or truncated only after
												// the server has answered, so when GetResponse
												// throws, no local file is touched.
												fileStream = System.IO.File.Create(localFilename);
												{
													var withBlock = new byte[4096];
													int readCount = 0;
													// Copies in chunks of up to 4096 bytes until Read
													// returns 0 at the end of the stream. For example, a
													// 10000-byte file needs at least three reads with
													// data plus the final zero read, whose zero-length
													// Write adds nothing.
													do
														{
															readCount = ftpStream.Read(withBlock, 0, withBlock.Length);
															fileStream.Write(withBlock, 0, readCount);
														} while (!(readCount == 0));
													withBlock = null;
												}
											}
									}
								wRequest = null;
							}
						catch (Exception ex)
							{
								// SetProjectError and Err().Clear bracket the handler, so the
								// Visual Basic Err object is empty afterwards; the full exception
								// text goes to the error log under the method name.
								ProjectData.SetProjectError(ex);
								Exception ftpEx = ex;
								functionReturnValue = false;
								GlobalFile.WriteToErrorLog("DownloadFileFTP(): \r\n" + ftpEx.ToString());
								Information.Err().Clear();
							}
						// Runs after both success and failure, closing the response and then both
						// streams. A transfer that fails midway leaves its partly written local
						// file on disk.
						if (response != null)
							{
								response.Close();
								response = null;
							}
						if (fileStream != null)
							{
								fileStream.Close();
								fileStream.Dispose();
								fileStream = null;
							}
						if (ftpStream != null)
							{
								ftpStream.Close();
								ftpStream.Dispose();
								ftpStream = null;
							}

						return functionReturnValue;
					}

				/// <summary>
				/// Returns one parsed item per non-blank line of the server's detailed listing, or
				/// an empty list when the request, response or reading fails. Errors are logged,
				/// never thrown. wRequest receives the created request and is not reset.
				/// </summary>
				private List<FTPDirectoryListItem> ListFTPDirectoryDetails(ref System.Net.FtpWebRequest wRequest, string uri)
					{
						System.IO.Stream ftpStream = null;
						System.Net.WebResponse response = null;
						System.IO.StreamReader sr = null;
						List<FTPDirectoryListItem> returnValue = new List<FTPDirectoryListItem>();

						try
							{
								wRequest = (System.Net.FtpWebRequest)System.Net.WebRequest.Create(uri);
								if (wRequest != null)
									{
										System.Net.FtpWebRequest es = wRequest;
										es.Proxy = GetProxy();
										es.Credentials = new System.Net.NetworkCredential(_ftpUser, _ftpPwd);
										es.KeepAlive = false;
										es.Method = System.Net.WebRequestMethods.Ftp.ListDirectoryDetails;
										es.UseBinary = true;
										es.UsePassive = true;
										es = null;
										// This inner catch keeps a failed GetResponse away from
										// the outer handler. response stays null, so the reading
										// below is skipped and the empty list is returned.
										try
											{
												response = wRequest.GetResponse();
											}
										catch (Exception ex)
											{
												ProjectData.SetProjectError(ex);
												Exception ftpEx = ex;
												GlobalFile.WriteToErrorLog("ListFTPDirectoryDetails(): \r\n" + ftpEx.ToString());
												Information.Err().Clear();
											}
										if (response != null)
											{
												ftpStream = response.GetResponseStream();
												if (ftpStream != null)
													{
														// Reads with UTF7 unless the stream starts with a
														// byte order mark, in which case the reader takes
														// the encoding the mark names.
														sr = new StreamReader(ftpStream, Encoding.UTF7, true);
														string fileData = sr.ReadToEnd();
														sr.Close();
														sr.Dispose();
														sr = null;
														string[] dirDetailsArr = null;
														if (fileData != null)
															{
																// Splitting on '\r' alone leaves the '\n' of each
																// CRLF ending at the start of the next piece, which
																// the Trim below removes.
																dirDetailsArr = fileData.Split('\r');
															}
														fileData = null;
														if (dirDetailsArr != null && dirDetailsArr.Length > 0)
															{
																int iIndex = 0;
																int iMax = dirDetailsArr.Length - 1;
																int i = iIndex;
																for (; i <= iMax; i += 1)
																	{
																		if (dirDetailsArr[i] != null && string.Compare(dirDetailsArr[i], string.Empty) != 0)
																			{
																				// For a listing "a\r\nb\r\n" the pieces are "a",
																				// "\nb" and "\n". Trimming gives "a", "b" and "", so
																				// two items are added.
																				string strDirDetails = dirDetailsArr[i].Trim();
																				if (strDirDetails != null && string.Compare(strDirDetails, string.Empty) != 0)
																					{
																						// Each kept line goes to ParseFTPDirectoryListItem
																						// in listing order, and its result is added as
																						// returned.
																						FTPDirectoryListItem dirListItem = ParseFTPDirectoryListItem(strDirDetails);
																						returnValue.Add(dirListItem);
																						dirListItem = null;
																					}
																				strDirDetails = null;
																			}
																	}
															}
														dirDetailsArr = null;
														// Streams closed here are set to null so the finally
														// block does not close them again; finally handles
														// only what an exception left open.
														ftpStream.Close();
														ftpStream.Dispose();
														ftpStream = null;
													}
												response.Close();
												response = null;
											}
									}
							}
						catch (Exception ex)
							{
								ProjectData.SetProjectError(ex);
								Exception ftpEx = ex;
								GlobalFile.WriteToErrorLog("ListFTPDirectoryDetails(): \r\n" + ftpEx.ToString());
								Information.Err().Clear();
							}
						finally
							{
								if (sr != null)
									{
										sr.Close();
										sr.Dispose();
										sr = null;
									}
								if (ftpStream != null)
									{
										ftpStream.Close();
										ftpStream.Dispose();
										ftpStream = null;
									}
								if (response != null)
									{
										response.Close();
										response = null;
									}
							}
						return returnValue;
					}

				/// <summary>
				/// Writes FileInfo.xml in the project folder. Entries follow this order: the
				/// project file, the files directly in the folder, VISSYMBO images, the HTML tree
				/// and the FB tree. Nothing is written when the project folder is missing. An
				/// exception anywhere is logged and nothing is saved, because Save is the last
				/// step.
				/// </summary>
				private void GenerateFileInfo()
					{
						try
							{
								string rootPath = GlobalFile.glbProject.Path;
								string vissymbosPath = System.IO.Path.Combine(GlobalFile.glbProject.Path, "VISSYMBO");
								string htmlPath = System.IO.Path.Combine(GlobalFile.glbProject.Path, "HTML");
								string fbPath = System.IO.Path.Combine(GlobalFile.glbProject.Path, "FB");
								if (System.IO.Directory.Exists(rootPath))
									{
										int[] crc32Table = GlobalFile.CreateCRC32Table();
										System.IO.DirectoryInfo di = new System.IO.DirectoryInfo(rootPath);
										System.IO.FileInfo[] fileInfos = di.GetFiles();
										System.Xml.XmlDocument xmlDoc = new System.Xml.XmlDocument();
										int count = 0;
										System.Xml.XmlNode xmlRootNode = null;
										// XML element names cannot contain spaces, so "My Project"
										// becomes the root element "My_Project". Other characters
										// invalid in names still make CreateElement throw, which
										// ends in the catch.
										if (GlobalFile.glbProject.Projectname.Contains(" "))
											{
												xmlRootNode = xmlDoc.AppendChild(xmlDoc.CreateElement(GlobalFile.glbProject.Projectname.Replace(" ", "_")));
											}
										else
											{
												xmlRootNode = xmlDoc.AppendChild(xmlDoc.CreateElement(GlobalFile.glbProject.Projectname));
											}
										System.IO.FileInfo fi = null;
										System.Xml.XmlNode xmlFileNode = null;
										System.Xml.XmlNode xmlAttrNode = null;
										//Add Project file info
										if (System.IO.File.Exists(GlobalFile.glbProject.Filename))
											{
												// The project file is recorded by file name only and
												// becomes File_0 when it exists, since count starts
												// at 0.
												fi = new System.IO.FileInfo(GlobalFile.glbProject.Filename);
												xmlFileNode = xmlRootNode.AppendChild(xmlDoc.CreateElement("File_" + count.ToString()));
												xmlAttrNode = xmlFileNode.AppendChild(xmlDoc.CreateElement("name"));
												xmlAttrNode.InnerText = System.IO.Path.GetFileName(GlobalFile.glbProject.Filename);
												xmlAttrNode = xmlFileNode.AppendChild(xmlDoc.CreateElement("size"));
												xmlAttrNode.InnerText = (fi.Length).ToString();
												xmlAttrNode = xmlFileNode.AppendChild(xmlDoc.CreateElement("crc"));
												xmlAttrNode.InnerText = GlobalFile.GetCRC32(fi.FullName, crc32Table);

												count += 1;
											}
										foreach (System.IO.FileInfo fi_loopVariable in fileInfos)
											{
												fi = fi_loopVariable;
												// Both manifest names are skipped so that the
												// listing does not describe an earlier copy of
												// itself; the comparison is case-sensitive.
												if (string.Compare(fi.Name, "FileInfo.xml") != 0 && string.Compare(fi.Name, "RemoteFileInfo.xml") != 0)
													{
														if (System.IO.File.Exists(fi.FullName))
															{
																xmlFileNode = xmlRootNode.AppendChild(xmlDoc.CreateElement("File_" + count.ToString()));
																xmlAttrNode = xmlFileNode.AppendChild(xmlDoc.CreateElement("name"));
																xmlAttrNode.InnerText = fi.Name;
																xmlAttrNode = xmlFileNode.AppendChild(xmlDoc.CreateElement("size"));
																xmlAttrNode.InnerText = (fi.Length).ToString();
																xmlAttrNode = xmlFileNode.AppendChild(xmlDoc.CreateElement("crc"));
																xmlAttrNode.InnerText = GlobalFile.GetCRC32(fi.FullName, crc32Table);

																count += 1;
															}
													}
											}

										//Add VISSYMBOS Dirs and images
										if (System.IO.Directory.Exists(vissymbosPath))
											{
												// Only one level of folders below VISSYMBO is
												// scanned, and only files whose extension is .png,
												// .bmp or .gif in any case. Files lying directly in
												// VISSYMBO or deeper are not listed. Names look like
												// "VISSYMBO\Pumps\p1.png", using the folder names as
												// found on disk.
												di = new System.IO.DirectoryInfo(vissymbosPath);
												System.IO.DirectoryInfo[] dirs = di.GetDirectories();
												foreach (System.IO.DirectoryInfo d in dirs)
													{
														fileInfos = d.GetFiles();
														foreach (System.IO.FileInfo fi_loopVariable in fileInfos)
															{
																fi = fi_loopVariable;
																if (string.Compare(fi.Extension, ".png", true) == 0 || string.Compare(fi.Extension, ".bmp", true) == 0 || string.Compare(fi.Extension, ".gif", true) == 0)
																	{
																		xmlFileNode = xmlRootNode.AppendChild(xmlDoc.CreateElement("File_" + count.ToString()));
																		xmlAttrNode = xmlFileNode.AppendChild(xmlDoc.CreateElement("name"));
																		xmlAttrNode.InnerText = di.Name + "\\" + d.Name + "\\" + fi.Name;
																		xmlAttrNode = xmlFileNode.AppendChild(xmlDoc.CreateElement("size"));
																		xmlAttrNode.InnerText = (fi.Length).ToString();
																		xmlAttrNode = xmlFileNode.AppendChild(xmlDoc.CreateElement("crc"));
																		xmlAttrNode.InnerText = GlobalFile.GetCRC32(fi.FullName, crc32Table);

																		count += 1;
																	}
															}
													}
											}

										//Add HTML files and subdir and files
										if (GlobalFile.glbProject.useHTML != 0 && System.IO.Directory.Exists(htmlPath))
											{
												// count is passed by ref, so HTML entries continue
												// the numbering where the earlier groups stopped;
												// this tree is added only when useHTML is nonzero.
												GetDirectoryFileInfos(htmlPath, ref count, ref xmlRootNode, ref xmlDoc, ref crc32Table);
											}

										//Add FB files and subdir and files
										if (GlobalFile.glbProject.FB != 0 && System.IO.Directory.Exists(fbPath))
											{
												// Same walk for the FB tree, only when FB is
												// nonzero, continuing the same numbering.
												GetDirectoryFileInfos(fbPath, ref count, ref xmlRootNode, ref xmlDoc, ref crc32Table);
											}

										xmlDoc.Save(System.IO.Path.Combine(GlobalFile.glbProject.Path, "FileInfo.xml"));
									}

								rootPath = null;
								vissymbosPath = null;
							}
						catch (Exception ex)
							{
								ProjectData.SetProjectError(ex);

								Exception exc = ex;
								GlobalFile.WriteToErrorLog(exc.ToString());

								Information.Err().Clear();
							}
					}

				/// <summary>
				/// Recursively appends one entry for every file under dir to rootNode, visiting
				/// each folder's subfolders before its own files. Exceptions are swallowed without
				/// logging. Entries appended before a failure stay, and because each recursive call
				/// has its own handler, one failing subfolder does not stop its siblings.
				/// </summary>
				private void GetDirectoryFileInfos(string dir, ref int fileCount, ref System.Xml.XmlNode rootNode, ref System.Xml.XmlDocument xmlDoc, ref int[] crc32Table)
					{
						string[] entries = null;
						string[] fileEntries = null;
						string rootDir = null;
						System.IO.FileInfo fi = null;
						System.Xml.XmlNode xmlFileNode = null;
						System.Xml.XmlNode xmlAttrNode = null;

						try
							{
								if (dir != null && System.IO.Directory.Exists(dir) && xmlDoc != null)
									{
										// The trailing separator makes the stripped names start
										// with the folder name rather than a separator.
										rootDir = GlobalFile.glbProject.Path + System.IO.Path.DirectorySeparatorChar;
										entries = System.IO.Directory.GetDirectories(dir);
										fileEntries = System.IO.Directory.GetFiles(dir);
										//Directory
										if (entries != null && entries.Length > 0)
											{
												int iIndex = 0;
												int iMax = entries.Length - 1;
												int i = iIndex;
												for (; i <= iMax; i += 1)
													{
														GetDirectoryFileInfos(entries[i], ref fileCount, ref rootNode, ref xmlDoc, ref crc32Table);
													}
											}
										//File
										if (fileEntries != null && fileEntries.Length > 0)
											{
												int iIndex = 0;
												int iMax = fileEntries.Length - 1;
												int i = iIndex;
												for (; i <= iMax; i += 1)
													{
														if (fileEntries[i] != null && string.Compare(fileEntries[i], string.Empty) != 0)
															{
																fi = new System.IO.FileInfo(fileEntries[i]);
																xmlFileNode = rootNode.AppendChild(xmlDoc.CreateElement("File_" + fileCount.ToString()));
																xmlAttrNode = xmlFileNode.AppendChild(xmlDoc.CreateElement("name"));
																// The project path text is removed from dir and a
																// backslash is always used as the separator. For
																// example, with project path C:\P, dir C:\P\HTML\img
																// and file a.png, the name is "HTML\img\a.png".
																// CheckFile converts the backslashes back.
																xmlAttrNode.InnerText = dir.Replace(rootDir, string.Empty) + "\\" + fi.Name;
																xmlAttrNode = xmlFileNode.AppendChild(xmlDoc.CreateElement("size"));
																xmlAttrNode.InnerText = (fi.Length).ToString();
																xmlAttrNode = xmlFileNode.AppendChild(xmlDoc.CreateElement("crc"));
																xmlAttrNode.InnerText = GlobalFile.GetCRC32(fi.FullName, crc32Table);

																// fileCount is a ref, so the increment is seen by
																// the caller and by the later recursive calls.
																fileCount += 1;
															}
													}
											}
									}
							}
						catch (Exception ex)
							{
								ProjectData.SetProjectError(ex);

								Exception exc = ex;
								Information.Err().Clear();
							}
						finally
							{
								entries = null;
								fileEntries = null;
								fi = null;
								xmlFileNode = null;
								xmlAttrNode = null;
							}
					}

				/// <summary>
				/// Writes CALROZOInfo.xml in the application folder listing the runtime files that
				/// exist: the fixed list, every DRANETRA_*.dll and the CF_Assemblies database libraries.
				/// Missing files are skipped without an entry.
				/// </summary>
				private void GenerateCALROZOFileInfo()
					{
						try
							{
								// This fixed list of runtime files is written first, in array
								// order, before the DRANETRA and CF_Assemblies groups, all sharing
								// one count.
								string[] source = new string[] {
		                    Path.Combine(GlobalFile.AppPath, "VOKPLUS.exe"),
		                    Path.Combine(GlobalFile.AppPath, "ScriptingInterfaces.dll"),
		                    Path.Combine(GlobalFile.AppPath, "OpenNETCF.dll"),
		                    Path.Combine(GlobalFile.AppPath, "utility.dll"),
		                    Path.Combine(GlobalFile.AppPath, "Schnittstellen.dll"),
		                    Path.Combine(GlobalFile.AppPath, "locale.ini"),
		                    Path.Combine(GlobalFile.AppPath, "KillCALROZO.exe"),
		                    Path.Combine(GlobalFile.AppPath, "VisAMVOK.ini"),
		                    Path.Combine(GlobalFile.AppPath, "NetInfo.exe")
		                };

								int[] crc32Table = GlobalFile.CreateCRC32Table();
								System.Xml.XmlDocument xmlDoc = new System.Xml.XmlDocument();
								int count = 0;
								System.Xml.XmlNode xmlRootNode = xmlDoc.AppendChild(xmlDoc.CreateElement("CALROZO_Files"));
								System.Xml.XmlNode xmlFileNode = null;
								System.Xml.XmlNode xmlAttrNode = null;
								foreach (string f in source)
									{
										if (System.IO.File.Exists(f))
											{
												var calrozoFi = new FileInfo(f);
												xmlFileNode = xmlRootNode.AppendChild(xmlDoc.CreateElement("File_" + count.ToString()));
												xmlAttrNode = xmlFileNode.AppendChild(xmlDoc.CreateElement("name"));
												xmlAttrNode.InnerText = calrozoFi.Name;
												xmlAttrNode = xmlFileNode.AppendChild(xmlDoc.CreateElement("size"));
												xmlAttrNode.InnerText = (calrozoFi.Length).ToString();
												xmlAttrNode = xmlFileNode.AppendChild(xmlDoc.CreateElement("crc"));
												xmlAttrNode.InnerText = GlobalFile.GetCRC32(calrozoFi.FullName, crc32Table);
												count += 1;
											}
									}
								string exePath = GlobalFile.AppPath;
								// Matches file names in the application folder that start with
								// DRANETRA_ and end in .dll. GetFiles throws if AppPath does not
								// exist; the catch then logs it and nothing is saved.
								var exeFiles = System.IO.Directory.GetFiles(exePath, "DRANETRA_*.dll");
								if (exeFiles != null && exeFiles.Length > 0)
									{
										foreach (string f in exeFiles)
											{
												if (System.IO.File.Exists(f))
													{
														var calrozoFi = new FileInfo(f);
														xmlFileNode = xmlRootNode.AppendChild(xmlDoc.CreateElement("File_" + count.ToString()));
														xmlAttrNode = xmlFileNode.AppendChild(xmlDoc.CreateElement("name"));
														xmlAttrNode.InnerText = calrozoFi.Name;
														xmlAttrNode = xmlFileNode.AppendChild(xmlDoc.CreateElement("size"));
														xmlAttrNode.InnerText = (calrozoFi.Length).ToString();
														xmlAttrNode = xmlFileNode.AppendChild(xmlDoc.CreateElement("crc"));
														xmlAttrNode.InnerText = GlobalFile.GetCRC32(calrozoFi.FullName, crc32Table);
														count += 1;
													}
											}
									}

								// These entries keep only the bare file name, so the CF_Assemblies
								// folder does not appear in the manifest.
								string[] cfSource = new string[] { Path.Combine(GlobalFile.AppPath, "CF_Assemblies\\MySql.Data.CF.dll"), Path.Combine(GlobalFile.AppPath, "CF_Assemblies\\FirebirdSql.Data.FirebirdClient.dll"), Path.Combine(GlobalFile.AppPath, "CF_Assemblies\\System.Data.SqlClient.dll"), Path.Combine(GlobalFile.AppPath, "CF_Assemblies\\dbnetlib.dll") };
								foreach (string f in cfSource)
									{
										if (System.IO.File.Exists(f))
											{
												FileInfo calrozoFi = new FileInfo(f);
												xmlFileNode = xmlRootNode.AppendChild(xmlDoc.CreateElement("File_" + count.ToString()));
												xmlAttrNode = xmlFileNode.AppendChild(xmlDoc.CreateElement("name"));
												xmlAttrNode.InnerText = calrozoFi.Name;
												xmlAttrNode = xmlFileNode.AppendChild(xmlDoc.CreateElement("size"));
												xmlAttrNode.InnerText = (calrozoFi.Length).ToString();
												xmlAttrNode = xmlFileNode.AppendChild(xmlDoc.CreateElement("crc"));
												xmlAttrNode.InnerText = GlobalFile.GetCRC32(calrozoFi.FullName, crc32Table);
												count += 1;
											}
									}

								// Saved only after all three groups, replacing any existing
								// CALROZOInfo.xml.
								xmlDoc.Save(System.IO.Path.Combine(GlobalFile.AppPath, "CALROZOInfo.xml"));
							}
						catch (Exception ex)
							{
								ProjectData.SetProjectError(ex);

								Exception exc = ex;
								GlobalFile.WriteToErrorLog(exc.ToString());

								Information.Err().Clear();
							}
					}

				/// <summary>
				/// Returns false only when the file exists, the first manifest entry whose name
				/// matches ignoring case has the file's size, and its CRC matches. Every other case
				/// returns true: an empty path, a missing file, a null document, no matching entry,
				/// a size or CRC mismatch, or an exception.
				/// </summary>
				private bool CheckFile(System.Xml.XmlDocument xmlDoc, string rootPath, string relativeFilePath, int[] crc32Table)
					{
						long storedFileSize = 0;
						try
							{
								if (relativeFilePath != null && string.Compare(relativeFilePath, string.Empty) != 0)
									{
										// Backslashes are turned into the platform separator only
										// to build the disk path; the entry lookup uses
										// relativeFilePath unchanged, matching names written with
										// backslashes.
										string filePath = System.IO.Path.Combine(rootPath, relativeFilePath.Replace('\\', System.IO.Path.DirectorySeparatorChar));
										if (System.IO.File.Exists(filePath) && xmlDoc != null)
											{
												// The document element is the root holding the File_n
												// entries, so an XML declaration or comment before it
												// is skipped.
												var xEl = xmlDoc.DocumentElement;
												if (xEl != null)
													{
														// The loop returns on the first matching entry, so
														// later entries with the same name are never read.
														foreach (System.Xml.XmlNode xmlFileNode in xEl.ChildNodes)
															{
																var xmlAttrNode = xmlFileNode["name"];
																if (xmlAttrNode != null)
																	{
																		string strFileName = xmlAttrNode.InnerText;
																		if (string.Compare(relativeFilePath, strFileName, true) == 0)
																			{
																				xmlAttrNode = xmlFileNode["size"];
																				//File size
																				if (xmlAttrNode != null)
																					{
																						// TryParse writes 0 when it fails, so a missing or
																						// unreadable size leaves 0 and any non-empty file
																						// then counts as changed.
																						long.TryParse(xmlAttrNode.InnerText, out storedFileSize);
																					}
																				//Check file size matches
																				var fi = new System.IO.FileInfo(filePath);
																				var fileSize = fi.Length;

																				// Size is compared first, so the CRC is computed
																				// only when sizes agree. For example, a stored 1200
																				// against an actual 1250 returns true without
																				// reading the file.
																				if (storedFileSize != fileSize)
																					{
																						return true;
																					}
																				else
																					{
																						var strNewCrc32 = string.Empty;
																						string strCrc32 = string.Empty;
																						xmlAttrNode = xmlFileNode["crc"];
																						if (xmlAttrNode != null)
																							{
																								strCrc32 = xmlAttrNode.InnerText;
																							}

																						strNewCrc32 = GlobalFile.GetCRC32(filePath, crc32Table);
																						//Check crc32 matches
																						if (string.Compare(strNewCrc32, strCrc32, true) != 0)
																							{
																								return true;
																							}
																						else
																							{
																								return false;
																							}
																					}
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

								Exception exc = ex;
								GlobalFile.WriteToErrorLog(exc.ToString());
								// After logging, the exception text is also shown in a message
								// box, and the method falls through to return true.
								Interaction.MsgBox(exc.ToString(), MsgBoxStyle.OkOnly, null);

								Information.Err().Clear();
							}
						// Reached when no entry matched or a precondition failed, so the file is
						// treated as changed.
						return true;
					}
			}
	}
