// Stand-in for the Shell32 COM objects (Shell, Folder, FolderItems, FolderItem) that
// 084_CreateShortcut calls: only those members, on the file system.
using System.IO;

namespace Shell32
{
	public class Shell
	{
		// The folder object for a directory, or null when there is none.
		public Folder NameSpace(object vDir)
		{
			return Directory.Exists(vDir.ToString()) ? new Folder(vDir.ToString()) : null;
		}
	}

	public class ShellClass : Shell
	{
	}

	public class Folder
	{
		private readonly string m_Pfad;

		internal Folder(string Pfad)
		{
			m_Pfad = Pfad;
		}

		public FolderItems Items()
		{
			return new FolderItems(m_Pfad);
		}
	}

	public class FolderItems
	{
		private readonly string m_Pfad;

		internal FolderItems(string Pfad)
		{
			m_Pfad = Pfad;
		}

		// The item of that name in the folder, or null when the folder holds no such file.
		public FolderItem Item(object index)
		{
			string Datei = System.IO.Path.Combine(m_Pfad, index.ToString());
			return File.Exists(Datei) ? new FolderItem(Datei) : null;
		}
	}

	public class FolderItem
	{
		private readonly string m_Datei;

		internal FolderItem(string Datei)
		{
			m_Datei = Datei;
		}

		// The shortcut object for this file; Save writes it there.
		public object GetLink
		{
			get { return new ShellLinkObject(m_Datei); }
		}
	}
}
