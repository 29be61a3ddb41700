// Stand-in for the Shell32 COM ShellLinkObject: holds the shortcut's target, working directory,
// arguments and description, and Save writes them as a Windows shell link (.lnk) file.
using System;
using System.IO;
using System.Text;

namespace Shell32
{
	public class ShellLinkObject
	{
		private readonly string m_Datei;

		public string Path { get; set; } = "";
		public string Arguments { get; set; } = "";
		public string Description { get; set; } = "";
		public string WorkingDirectory { get; set; } = "";

		internal ShellLinkObject(string Datei)
		{
			m_Datei = Datei;
		}

		// Writes the link to its own file (vWhere missing) or to the file named by vWhere.
		public void Save(object vWhere)
		{
			string Ziel = vWhere is string ? (string)vWhere : m_Datei;
			using (BinaryWriter bw = new BinaryWriter(File.Create(Ziel)))
			{
				// Shell link header: size, class id, flags, attributes, three times, file size,
				// icon index, show command (normal), hot key and reserved fields.
				int Flags = 0x02 | 0x80; // HasLinkInfo, IsUnicode
				if (Description.Length > 0) Flags |= 0x04;
				if (WorkingDirectory.Length > 0) Flags |= 0x10;
				if (Arguments.Length > 0) Flags |= 0x20;
				bw.Write(0x4C);
				bw.Write(new Guid("00021401-0000-0000-C000-000000000046").ToByteArray());
				bw.Write(Flags);
				bw.Write(new byte[4 + 24 + 4 + 4]);
				bw.Write(1);
				bw.Write(new byte[2 + 2 + 4 + 4]);

				// Link info: a fixed volume without label, then the target as local base path.
				byte[] Basis = Encoding.Default.GetBytes(Path + "\0");
				int VolumeGroesse = 0x11;
				bw.Write(0x1C + VolumeGroesse + Basis.Length + 1);
				bw.Write(0x1C);
				bw.Write(1); // VolumeIDAndLocalBasePath
				bw.Write(0x1C);
				bw.Write(0x1C + VolumeGroesse);
				bw.Write(0);
				bw.Write(0x1C + VolumeGroesse + Basis.Length);
				bw.Write(VolumeGroesse);
				bw.Write(3); // DRIVE_FIXED
				bw.Write(0);
				bw.Write(0x10);
				bw.Write((byte)0);
				bw.Write(Basis);
				bw.Write((byte)0);

				// String data in the order the format sets, each as a count and UTF-16 text.
				foreach (string s in new string[] { Description, WorkingDirectory, Arguments })
				{
					if (s.Length > 0)
					{
						bw.Write((ushort)s.Length);
						bw.Write(Encoding.Unicode.GetBytes(s));
					}
				}
				bw.Write(0); // terminal block
			}
		}
	}
}
