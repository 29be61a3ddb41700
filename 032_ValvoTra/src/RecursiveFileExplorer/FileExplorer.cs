/*
 * Builds a list of FileData records for the files in one directory, optionally filtered by
 * extension and optionally descending into subdirectories. Each FileExplorer constructor stores
 * the path, filter and recursion flag in fields and then calls getFiles at once, so FileList is
 * filled during construction. getFiles reads those fields rather than parameters; to recurse, it
 * points Path at each subdirectory in turn, calls itself, and then sets Path back. FileData is a
 * read-only holder of a file's full path, name, extension and size.
 */
using System;

using System.Collections;

using System.IO;

namespace RecursiveFileExplorer
{
	/// <summary>
	/// Summary description for FileData.
	/// </summary>
	public class FileData
	{
		private string	myFullName;
		private string	myName,myExtension;
		private long myLength;

		public FileData()
		{

		}

		public FileData(string strFullName, string strName, string strExtension, long intLength)
		{
			
			myFullName = strFullName;
			myName = strName;
			myExtension = strExtension;
			myLength = intLength;
		}

		public string FullName
		{
			get
			{ 
				return myFullName;
			}
		}

		public string Name
		{
			get
			{ 
				return myName;
			}
		}

		public string Extension
		{
			get{ return myExtension;}
		}

		public long Length
		{
			get
			{ 
				return myLength;
			}
		}

		public override String ToString()
		{
			return myFullName;
		}

	}
	/// <summary>
	/// Summary description for FileExplorer.
	/// </summary>
	public class FileExplorer
	{
		public ArrayList FileList = new ArrayList();

		public ArrayList Extensions = null;

		private string Path = "";

		private bool Recursive = true;

		/// <summary>
		/// Only the path is given here, so the scan is unfiltered and non-recursive, even though
		/// the Recursive field defaults to true.
		/// </summary>
		public FileExplorer(string path)
		{
			Path = path;
			Recursive = false;
			FileList = getFiles();
		}

		public FileExplorer(string path, ArrayList extensions)
		{
			Path = path;
			Extensions = extensions;
			Recursive = false;
			FileList = getFiles();
		}

		public FileExplorer(string path, bool recursive)
		{
			Path = path;
			Recursive = recursive;
			FileList = getFiles();
		}

		public FileExplorer(string path, ArrayList extensions, bool recursive)
		{
			Path = path;
			Extensions = extensions;
			Recursive = recursive;
			FileList = getFiles();
		}

		public ArrayList getFiles()
		{
			DirectoryInfo	dir = new DirectoryInfo(Path);
			ArrayList		list = new ArrayList();

			if (!dir.Exists)
			{
				throw new Exception("Source directory doesn't exist: " + Path);
			}

			FileInfo[] files = dir.GetFiles();
			
			foreach(FileInfo file in files)
			{
				// With no filter, every file is kept; otherwise checkFile must find the file's
				// extension in the list.
				if (Extensions == null)
				{
					list.Add(new FileData(file.FullName, file.Name, file.Extension, file.Length));
				}
				else
					if (checkFile(file.Extension))
				{
					list.Add(new FileData(file.FullName, file.Name, file.Extension, file.Length));
				}
			}

			// if the flag Recursive is not set to true, that means
			// that we will not get the files of the child folders.

			if (!Recursive)
			{
				return list;
			}

			// list all the child folders.
			DirectoryInfo[] dirs = dir.GetDirectories();
			string rootPath = Path;

			foreach(DirectoryInfo d in dirs)
			{
				// Path is the only input getFiles reads, so it is set to the child folder for the
				// nested call and restored afterwards.
				Path = d.FullName;
				// create a new instance of the FileList>
				ArrayList returnedList = new ArrayList();
				// and retrieve the next folder's files
				returnedList = getFiles();
				Path = rootPath;
			
				// and add them to the return list
				for(int i=0;i<returnedList.Count;i++)
				{
					FileData File = (FileData)returnedList[i];
					list.Add(new FileData(File.FullName, File.Name, File.Extension, File.Length));
				}
			}
			
			return list;
		}

		/// <summary>
		/// Returns true when strExtension equals any entry in Extensions. The comparison is exact
		/// and case-sensitive and includes the leading dot, so a list holding ".txt" keeps "a.txt"
		/// but not "a.TXT".
		/// </summary>
		private bool checkFile(string strExtension)
		{
			bool result = true;
	
			for(int i=0;i<Extensions.Count;i++)
			{
				if (Extensions[i].ToString() == strExtension)
				{
					result = false;
				}
			}

			if (result)
			{
				return false;
			}
			else
			{
				return true;
			}
		}
	}
}
