/*
 * Reads a table file made of a 32-byte header, 32-byte field descriptors and fixed-length records,
 * opened read-only in shared binary mode. dbfOpen fills hdr, tRecs, tFlds and the 1-based dfa
 * array, and keeps the handle and base path. dbfGetRecord and dbfGetMemoRecord depend on that
 * state, so dbfOpen must succeed before either is called.
 */
using System;
using System.IO;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
namespace ValvoTra
{
	class cDBASE
	{
		public struct dbFldArray
		{
			[Microsoft.VisualBasic.VBFixedString(11)]public string fldName;
			[Microsoft.VisualBasic.VBFixedString(1)]public string fldType;
			public byte fldLength;
			public short fldOffset;
			public byte fldDecimals;
		}
		public struct fldFldRecStruc
		{
			[Microsoft.VisualBasic.VBFixedString(11)]public string fldName;
			[Microsoft.VisualBasic.VBFixedString(1)]public string fldType;
			public int fda;
			public byte fLen;
			public byte decC;
			[Microsoft.VisualBasic.VBFixedString(14)]public string blank;
		}
		public struct fldHeaderRecord
		{
			public byte ver;
			public byte yy;
			public byte mm;
			public byte dd;
			public int recs;
			public short offset;
			public short rLen;
			[Microsoft.VisualBasic.VBFixedString(20)]public string dummy;
		}
		public fldHeaderRecord hdr;
		public fldFldRecStruc fld;

		public dbFldArray[] dfa;
		public int dbHandle;
		public int tRecs;
		public short tFlds;

		private string DBF_Name;

		public cDBASE()
		{
			DBF_Name = "";
		}
		public void dbfOpen(string fName)
		{
			// If the file is not found, the method returns and leaves all earlier state as it was.
			if (Operators.CompareString(FileSystem.Dir(fName, FileAttribute.Normal), "", false) == 0) {
				Interaction.MsgBox("File not exist");
				return;
			}
			dbHandle = FileSystem.FreeFile();
			DBF_Name = Path.Combine(Path.GetDirectoryName(fName), Path.GetFileNameWithoutExtension(fName));
			FileSystem.FileOpen(dbHandle, fName, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared, -1);
			if (FileSystem.LOF(dbHandle) == 0L) {
				FileSystem.FileClose(new int[] { dbHandle });
				return;
			}
			ValueType args = hdr;
			FileSystem.FileGet(dbHandle, ref args, -1L);
			hdr = args == null ? default(fldHeaderRecord) : (fldHeaderRecord)args;
			this.tRecs = hdr.recs;
			// Example: an offset of 97 gives (97-32)/32 = 2 fields, because integer division drops
			// the one extra byte after the descriptors.
			this.tFlds = (short)((hdr.offset - 32) / 32);
			if (this.tFlds < 1) {
				FileSystem.FileClose(new int[] { dbHandle });
				return;
			}
			// Slot 0 is never filled, so fields are indexed from 1 to tFlds.
			this.dfa = new dbFldArray[this.tFlds + 1];
			// Field offsets are 1-based positions within the record string, and byte 1 belongs to
			// no field. Example: field lengths of 10 and 5 give offsets 2 and 12.
			this.dfa[1].fldOffset = 2;
			int lastField = this.tFlds;
			for (int i = 1; i <= lastField; i++) {
				args = fld;
				FileSystem.FileGet(dbHandle, ref args, -1L);
				fld = args == null ? default(fldFldRecStruc) : (fldFldRecStruc)args;
				dfa[i].fldName = fld.fldName;
				dfa[i].fldType = fld.fldType;
				dfa[i].fldLength = fld.fLen;
				if (i < this.tFlds) {
					dfa[i + 1].fldOffset = checked((short)((int)this.dfa[i].fldOffset + (int)fld.fLen));
				}
				this.dfa[i].fldDecimals = fld.decC;
			}
		}
		public void dbfClose()
		{
			FileSystem.FileClose(new int[] { dbHandle });
		}
		public string dbfGetRecord(long recNum)
		{
			// FileGet reads as many bytes as the string is long, so rLen spaces set the size of
			// the read.
			string text = Strings.Space((int)hdr.rLen);
			long position = recOff(recNum);
			FileSystem.Seek(dbHandle, position);
			FileSystem.FileGet(dbHandle, ref text, -1L, false);
			return text;
		}
		public string dbfGetMemoRecord(long recNum)
		{
			string text = "";
			string pathname = this.DBF_Name + ".DBT";
			int fileNumber = FileSystem.FreeFile();
			FileSystem.FileOpen(fileNumber, pathname, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared, -1);
			int fileLength = checked((int)FileSystem.LOF(fileNumber));
			if (fileLength == 0) {
				FileSystem.FileClose(new int[] { fileNumber });
				return "";
			}
			// The two values at the start of the file are read here and then overwritten by the
			// reads at the block.
			FileSystem.Seek(fileNumber, 1L);
			int blockMarker = default(Int32);
			FileSystem.FileGet(fileNumber, ref blockMarker, -1L);
			int memoLength = default(Int32);
			FileSystem.FileGet(fileNumber, ref memoLength, -1L);
			// Blocks are 512 bytes, and Seek is 1-based, hence +1.
			int position = checked((int)(recNum * 512L));
			FileSystem.Seek(fileNumber, (long)checked(position + 1));
			FileSystem.FileGet(fileNumber, ref blockMarker, -1L);
			FileSystem.FileGet(fileNumber, ref memoLength, -1L);
			// The length is clamped to the bytes left after the 8-byte prefix. Example: for a
			// 2000-byte file and block 3, the position is 1536 and 456 bytes remain.
			long available = (long)fileLength - (long)position - 8L;
			if (memoLength > available) {
				memoLength = (int)Math.Max(0L, available);
			}
			if (memoLength > 0) {
				text = Strings.Space(memoLength);
				FileSystem.FileGet(fileNumber, ref text, -1L, false);
			}
			FileSystem.FileClose(new int[] { fileNumber });
			return text;
		}
		private long recOff(long recNum)
		{
			// Example: with rLen 16 and offset 97, record 3 starts at 2*16+97+1 = 130.
			return checked((recNum - 1L) * (long)this.hdr.rLen + (long)this.hdr.offset + 1L);
		}
	}
}
