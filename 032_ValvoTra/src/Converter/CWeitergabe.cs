using System;
using System.IO;
using System.Collections;
using System.Text;
using YaoDurant.Win32;
using System.Threading;
using ICSharpCode.SharpZipLib.Zip;
using ICSharpCode.SharpZipLib.Checksums;
using WinFormsEx;
namespace Converter
{
	/// <summary>
	/// CWeitergabe ist für das Downloaden verantwortlich (Köperliche Weitergabe)
	/// </summary>

	public partial class CWeitergabe
	{
		#region "Eventhandler"
		/// <summary>
		/// Raised only through the Fire* helpers below, which skip the call when no handler is
		/// attached.
		/// </summary>
		public event OnTransferSuccessDelegate	OnTransferSuccess;
		public event OnReportStatusDelegate		OnReportStatus;
		public event OnReportProgressDelegate	OnReportProgress;
		public event OnErrorDelegate			OnError;
		#endregion

		#region "Attribute"
			public string  m_strLanguageID = "de-DE"; // setzen für Übersetzung
			private System.Globalization.CultureInfo m_ci = null;
          
		#region "Attribute(Save)" 
			/// <summary>
			/// Strings come from the "library.StringResources" resources of this assembly, looked
			/// up in the culture built in the constructor.
			/// </summary>
			private System.Resources.ResourceManager m_rmStrings = new System.Resources.ResourceManager("library.StringResources", System.Reflection.Assembly.GetExecutingAssembly());
			
			private string m_ProjektOrdner = "";
			private string m_Zielpfad = "";
			private Crc32 m_crc = new Crc32();
			private Hashtable m_htCrc = new Hashtable();
			private Hashtable m_htCrcNew = new Hashtable();
			private bool m_CALROZOKopieren = false;
			private bool m_CALROZOStarten = false;

			
		#endregion // Attribute

		#endregion
		#region "Methoden(Save)"

			#region "Initialisierung" 
				/// <summary>
				/// Konstruktor
				/// </summary>
				public CWeitergabe(string ProjektOrdner, string Zielpfad, bool CALROZOKopieren, bool CALROZOStarten, string LanguageID)
				{
					// An unknown LanguageID makes the CultureInfo constructor throw, so no
					// instance is created with an unusable culture.
					m_strLanguageID = LanguageID;
					m_ci = new System.Globalization.CultureInfo(m_strLanguageID);

					m_CALROZOKopieren = CALROZOKopieren;
					m_ProjektOrdner = ProjektOrdner;
					m_Zielpfad = Zielpfad;
					m_CALROZOStarten = CALROZOStarten;
				}
			#endregion

			#region "useful"

			/// <summary>
			/// Copies all files and subdirectories of a directory to a new one. File will is updated upon change.
			/// </summary>
			/// <param name="filesCopied">current number of copied files, call with 0 as first</param>
			/// <param name="fileCount">total number of files</param>
			/// <param name="SourcePath">Directory to be copied</param>
			/// <param name="DestinationPath">Destination directory</param>
			/// <param name="Overwrite">True - existing files will be overwritten.</param>
			public void Copy(int filesCopied, int fileCount, string SourcePath, string DestinationPath, bool Overwrite)
			{
				// Both paths are trimmed, so "  C:\Proj  " and "C:\Proj" name the same folder; a
				// null path throws before anything is copied.
				Copy(filesCopied, fileCount, new DirectoryInfo(SourcePath.Trim()),
					new DirectoryInfo(DestinationPath.Trim()), null, null, Overwrite);
			}

			/// <summary>
			/// Copies all files and subdirectories of a directory to a new one, only files matching the
			/// specified filter.
			/// </summary>
			/// <param name="filesCopied">current number of copied files, call with 0 as first</param>
			/// <param name="fileCount">total number of files</param>
			/// <param name="SourcePath">Directory to be copied</param>
			/// <param name="DestinationPath">Destination directory</param>
			/// <param name="SourceFileFilter">Source file filter</param>
			/// <param name="Overwrite">True - existing files will be overwritten.</param>
			public void Copy(int filesCopied, int fileCount, string SourcePath, string DestinationPath, 
				string SourceFileFilter, bool Overwrite)
			{
				Copy(filesCopied, fileCount, new DirectoryInfo(SourcePath.Trim()),
					new DirectoryInfo(DestinationPath.Trim()), null, SourceFileFilter, Overwrite);
			}

			/// <summary>
			/// Copies all files and subdirectories of a directory to a new one, only files matching the
			/// specified filter and directorys matching the source directory filter.
			/// </summary>
			/// <param name="filesCopied">current number of copied files, call with 0 as first</param>
			/// <param name="fileCount">total number of files</param>
			/// <param name="SourcePath">Directory to be copied</param>
			/// <param name="DestinationPath">Destination directory</param>
			/// <param name="SourceDirectoryFilter">filter for source directories</param>
			/// <param name="SourceFileFilter">Source file filter</param>
			/// <param name="Overwrite">True - existing files will be overwritten.</param>
			public void Copy(int filesCopied, int fileCount, string SourcePath, string DestinationPath, string SourceDirectoryFilter, 
				string SourceFileFilter, bool Overwrite)
			{
				Copy(filesCopied, fileCount, new DirectoryInfo(SourcePath.Trim()),
					new DirectoryInfo(DestinationPath.Trim()), SourceDirectoryFilter, SourceFileFilter, Overwrite);
			}

			/// <summary>
			/// Copies all files and subdirectories of a directory to a new one. File will is updated uppon change.
			/// </summary>
			/// <param name="filesCopied">current number of copied files, call with 0 as first</param>
			/// <param name="fileCount">total number of files</param>
			/// <param name="SourceDirectory">Directory to be copied</param>
			/// <param name="DestinationDirectory">Destination directory</param>
			/// <param name="Overwrite">True - existing files will be overwritten.</param>
			public void Copy(int filesCopied, int fileCount, DirectoryInfo SourceDirectory, DirectoryInfo DestinationDirectory, 
				bool Overwrite)
			{
				Copy(filesCopied, fileCount, SourceDirectory, DestinationDirectory, null, null, Overwrite);
			}

			/// <summary>
			/// Copies all files and subdirectories of a directory to a new one, only files matching the
			/// specified filter.
			/// </summary>
			/// <param name="filesCopied">current number of copied files, call with 0 as first</param>
			/// <param name="fileCount">total number of files</param>
			/// <param name="SourceDirectory">Directory to be copied</param>
			/// <param name="DestinationDirectory">Destination directory</param>
			/// <param name="SourceFileFilter">Source file filter</param>
			/// <param name="Overwrite">True - existing files will be overwritten.</param>
			public void Copy(int filesCopied, int fileCount, DirectoryInfo SourceDirectory, DirectoryInfo DestinationDirectory, 
				string SourceFileFilter, bool Overwrite)
			{
				Copy(filesCopied, fileCount, SourceDirectory, DestinationDirectory, null, SourceFileFilter, Overwrite);
			}
			/// <summary>
			/// Creates a empty folder.
			/// </summary>
			/// <param name="RootPath">RootPath</param>
			public bool MakeRootFolder(string RootPath)
			{
				// Returns true when RootPath already exists with the 0x10 attribute bit or the
				// creation loop ends successfully; any exception yields false.
				try
				{
					Rapi.CE_FIND_DATA info = new Rapi.CE_FIND_DATA();
					IntPtr search = YaoDurant.Win32.Rapi.CeFindFirstFile(RootPath, ref info);
					bool find = false;
                       
					if (search != YaoDurant.Win32.Rapi.INVALID_HANDLE_VALUE && (info.dwFileAttributes & 0x10) == 0x10)
					{
						find = true;
					}
                        
					if (!find)
					{
						// Each level is created from the device root down. Example: "\Storage
						// Card\App" splits into "", "Storage Card" and "App", creating "\Storage
						// Card" and then "\Storage Card\App"; the empty part is skipped.
						string[] dirs = RootPath.Split(System.IO.Path.DirectorySeparatorChar);
						string path = string.Empty;
						int handle = 0;
						foreach (string dir in dirs)
						{
							if (dir != System.IO.Path.DirectorySeparatorChar.ToString() && dir.Trim() != 	string.Empty)
							{
								path = path + System.IO.Path.DirectorySeparatorChar + dir;
								handle = YaoDurant.Win32.Rapi.CeCreateDirectory(path , 0);
							}
						}
                         
						// The result of the last CeCreateDirectory call decides the outcome; if
						// RootPath has no non-empty part, handle stays 0 and the method returns
						// false.
						if (handle != 1)
						{
							return false;
						}
                         
					}
                     
					return true;
				}
				catch(Exception except)
				{
					return false;
				}

			}
			private void bw_ProgressChanged(object sender, WinFormsEx.ProgressChangedEventArgs e)
			{
		
			}
			private void thr_RapiInit() 
			{
				try
				{
					int retval = 0;
					Rapi.RAPIINIT ri;
					ri = new Rapi.RAPIINIT();
					// cbSize must hold the marshalled size of the struct before CeRapiInitEx reads
					// it.
					ri.cbSize = System.Runtime.InteropServices.Marshal.SizeOf(ri);
					ri.heRapiInit = new IntPtr();
					ri.hrRapiInit = 0;
									
					retval = Rapi.CeRapiInitEx(ref ri);
					if (retval == 0)
					{
						using (ManualResetEvent initDone = new ManualResetEvent(false))
						{
							initDone.SafeWaitHandle = new Microsoft.Win32.SafeHandles.SafeWaitHandle(ri.heRapiInit, false);
							retval = initDone.WaitOne(10000) ? ri.hrRapiInit : -1;
						}
					}
	
					// A return of 0 from CeRapiInitEx, and then 0 in hrRapiInit once its event is
					// signalled within 10 s, is needed before the version query; here
					// m_initSuccess becomes true only when CeGetVersionEx then returns nonzero.
					// Exceptions are swallowed and leave m_initSuccess unchanged.
					if (retval == 0)
					{
						Rapi.CEOSVERSIONINFO vers;
						vers = new Rapi.CEOSVERSIONINFO();
						m_initSuccess = Rapi.CeGetVersionEx(ref vers) == 0 ? false : true;
					}
				}
				catch (Exception ex)
				{
				}
			}
			

			/// <summary>
			/// Runs the connection setup on the calling thread and reports failure through OnError
			/// with the localized "FehlerRapiInit" text.
			/// </summary>
			public bool RapiInit()
			{
				thr_RapiInit();

				if (!m_initSuccess)
				{
					FireOnError(ResStr("FehlerRapiInit"));
					return false;
				}
				else
				{
					return true;
				}
			}

			public void KillCALROZO()
			{
				Rapi.PROCESS_INFORMATION pi;
				pi = new Rapi.PROCESS_INFORMATION();
				// Path.Combine adds a separator only when needed, so m_Zielpfad works with or
				// without a trailing backslash. No error event is raised whatever CeCreateProcess
				// returns, and the caller is blocked for one second afterwards.
				Rapi.CeCreateProcess(System.IO.Path.Combine(m_Zielpfad, "KillCALROZO.exe"), 0, 0, 0, 0, 0, 0, 0, 0, ref pi);
				Thread.Sleep(1000);
			}

			public void StartCALROZO()
			{
				FireOnReportStatus(ResStr("CALROZOWirdGestartet"));

				// The separator is appended to the field itself, so later uses of m_Zielpfad also
				// see it. Example: "\Programme\CALROZO" becomes "\Programme\CALROZO\" and the launched
				// file "\Programme\CALROZO\CALROZO.exe".
				if (!m_Zielpfad.EndsWith(@"\"))
				{
					m_Zielpfad = m_Zielpfad + System.IO.Path.DirectorySeparatorChar;
				}
				Rapi.PROCESS_INFORMATION pi;
				pi = new Rapi.PROCESS_INFORMATION();
				Thread.Sleep(1000);
				int retVal = Rapi.CeCreateProcess((m_Zielpfad + "CALROZO.exe"), 0, 0, 0, 0, 0, 0, 0, 0, ref pi);

				// A result of 1 counts as a successful launch; on success the status text is
				// reported before OnTransferSuccess fires.
				if (retVal != 1)
				{
					FireOnError(ResStr("FehlerCALROZOStarten"));
				}
				else
				{
					FireOnReportStatus(ResStr("CALROZOStarten"));
					FireOnTransferSuccess();
				}
			}
			#endregion

			#region Events

			private void FireOnTransferSuccess()
			{
				if(OnTransferSuccess != null)
				{
					OnTransferSuccess();
				}
			}

			private void FireOnError(string errormessage)
			{
				if(OnError != null)
				{
					OnError(errormessage);
				}		
			}

			private void FireOnReportStatus(string statustext)
			{
				if(OnReportStatus != null)
				{
					OnReportStatus(statustext);
				}	
			}

			private void FireOnReportProgress(int percent)
			{
				if(OnReportProgress != null)
				{
					OnReportProgress(percent);
				}	
			}

			#endregion
			#region "Helper"
			/// <summary>
			/// Returns null when ID is found neither in m_ci nor in its fallback cultures.
			/// </summary>
			private string ResStr(string ID)
            {
                return m_rmStrings.GetString(ID, m_ci);
            }
            #endregion

		#endregion 
		private System.ComponentModel.Container components = null;
		private int m_filesCopied = 0;
		private bool m_initSuccess = false;
	}
}
