/*
 * Copies a directory tree recursively. Each overload trims its paths and passes through to the
 * six-argument Copy, where a null filter means no filtering. That Copy lists files and
 * subdirectories, creates the destination, recurses into each subdirectory, then copies the files.
 * The same filters and Overwrite flag apply at every level.
 */
using System;

namespace Obmezo.Utilities
{
	/// <summary>
	/// Summary description for Directory.
	/// </summary>
	public class xDirectory
	{
		#region DataBlocks Copy
		/// <summary>
		/// DataBlocks Copy
		/// </summary>
		public static void Copy(string SourcePath, string DestinationPath, bool Overwrite)
		{
			Copy(new System.IO.DirectoryInfo(SourcePath.Trim()), new System.IO.DirectoryInfo(DestinationPath.Trim()), null, null, Overwrite);
		}

		/// <summary>
		/// DataBlocks Copy
		/// </summary>
		public static void Copy(string SourcePath, string DestinationPath, string SourceFileFilter, bool Overwrite)
		{
			Copy(new System.IO.DirectoryInfo(SourcePath.Trim()), new System.IO.DirectoryInfo(DestinationPath.Trim()), null, SourceFileFilter, Overwrite);
		}

		/// <summary>
		/// DataBlocks Copy
		/// </summary>
		public static void Copy(string SourcePath, string DestinationPath, string SourceDirectoryFilter, string SourceFileFilter, bool Overwrite)
		{
			Copy(new System.IO.DirectoryInfo(SourcePath.Trim()), new System.IO.DirectoryInfo(DestinationPath.Trim()), SourceDirectoryFilter, SourceFileFilter, Overwrite);
		}

		/// <summary>
		/// DataBlocks Copy
		/// </summary>
		public static void Copy(System.IO.DirectoryInfo SourceDirectory, System.IO.DirectoryInfo DestinationDirectory, bool Overwrite)
		{
			Copy(SourceDirectory, DestinationDirectory, null, null, Overwrite);
		}

		/// <summary>
		/// DataBlocks Copy
		/// </summary>
		public static void Copy(System.IO.DirectoryInfo SourceDirectory, System.IO.DirectoryInfo DestinationDirectory, string SourceFileFilter, bool Overwrite)
		{
			Copy(SourceDirectory, DestinationDirectory, null, SourceFileFilter, Overwrite);
		}

		/// <summary>
		/// recursively copies all files and directories including directory structure
		/// <see cref="Obmezo.Utilities.xDirectory.Copy"/>Copy(string SourcePath, string DestinationPath, bool Overwrite)<see/>
		/// </summary>
		public static void Copy(System.IO.DirectoryInfo SourceDirectory, System.IO.DirectoryInfo DestinationDirectory, string SourceDirectoryFilter, string SourceFileFilter, bool Overwrite)
		{
			System.IO.FileInfo[] SourceFiles;
			System.IO.DirectoryInfo[] DirectoryFiles;

			// A null file filter takes every file; otherwise the trimmed filter is used as a
			// search pattern such as "*.txt".
			if(SourceFileFilter != null)
			{
				SourceFiles = SourceDirectory.GetFiles(SourceFileFilter.Trim());
			}
			else
			{
				SourceFiles = SourceDirectory.GetFiles();
			}

			// The directory filter is checked at each depth, so a subdirectory that does not match
			// is skipped along with everything inside it.
			if(SourceDirectoryFilter != null)
			{
				DirectoryFiles = SourceDirectory.GetDirectories(SourceDirectoryFilter.Trim());
			}
			else
			{
				DirectoryFiles = SourceDirectory.GetDirectories();
			}


			// The destination is created before recursing or copying, so child folders and files
			// always have an existing parent.
			if(!DestinationDirectory.Exists)
			{
				DestinationDirectory.Create();
			}

			// DIRECTORY RECURSION

			foreach(System.IO.DirectoryInfo d in DirectoryFiles)
			{
				// Example: subdirectory "b" of the source, with destination "D:\x", is copied to
				// "D:\x\b".
				Copy(d, new System.IO.DirectoryInfo(DestinationDirectory.FullName + "\\" + d.Name),
					SourceDirectoryFilter, SourceFileFilter, Overwrite);
			}

			// FILE HANDLING

			foreach(System.IO.FileInfo f in SourceFiles)
			{
				// With Overwrite false, CopyTo throws if the target file exists. This ends the
				// whole copy and leaves what was already copied in place.
				f.CopyTo(DestinationDirectory.FullName + "\\" + f.Name, Overwrite);
				
			}
		}



		#endregion
	}
}
