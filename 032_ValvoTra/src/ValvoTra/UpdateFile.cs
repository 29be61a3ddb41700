/*
 * Computes a standard CRC-32 checksum of a downloaded temporary file and compares it with an
 * expected hex string. The constructor stores the caller's values, with null becoming empty, and
 * builds a shared 256-entry lookup table the first time any instance is created. VerifyCRC calls
 * GetCRC32, which reads the temporary file in 4096-byte chunks through that table. It then
 * zero-pads both hex strings and records OK or Corrupt in Status.
 */
using System;
using System.Text;
using System.IO;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
namespace ValvoTra
{
    public class UpdateFile
    {

        private string _path;
        private string _name;
        private string _tmpPath;
        /// <summary>
        /// VerifyCRC left-pads this with zeros in place, so ExpectedCRC returns the padded form
        /// after verification.
        /// </summary>
        private string _expCRC;
        private string _calcCRC;
        private FileStatus _status;
        /// <summary>
        /// Static and filled once by the first constructor call, then shared by all instances;
        /// entry n holds byte value n after eight reflected shift-and-xor steps with
        /// CRC32Polynomial.
        /// </summary>
        private static Int32[] _CRC32Table;
        private const Int32 CRC32Polynomial = unchecked((Int32)0xEDB88320);

        public UpdateFile(string path, string name, string tmpPath, string crc)
        {
            this._path = string.Empty;
            this._name = string.Empty;
            this._tmpPath = string.Empty;
            this._expCRC = string.Empty;
            this._calcCRC = string.Empty;
            if (path != null)
            {
                this._path = path;
            }
            if (name != null)
            {
                this._name = name;
            }
            if (crc != null)
            {
                this._expCRC = crc;
            }
            if (tmpPath != null)
            {
                this._tmpPath = tmpPath;
            }
            if (_CRC32Table == null)
            {
                this.CreateCRC32Table();
            }
        }

        public string FileName
        {
            get { return this._name; }
        }

        public string Path
        {
            get { return this._path; }
        }

        public string ExpectedCRC
        {
            get { return this._expCRC; }
        }

        public string CalculatedCRC
        {
            get { return this._calcCRC; }
        }

        public FileStatus Status
        {
            get { return this._status; }
        }

        public void GetCRC32()
        {

            if (File.Exists(this._tmpPath))
            {
                try
                {
                    FileStream fStream = new FileStream(this._tmpPath, FileMode.Open, FileAccess.Read);
                    // Starting with all bits set and inverting at the end are the usual CRC-32
                    // initial value and final XOR.
                    int crc = -1;
                    byte[] myData = new byte[4097];
                    int readSize = 4096;
                    int bytesRead = fStream.Read(myData, 0, readSize);
                    while (bytesRead > 0)
                    {
                        int loopTo = bytesRead - 1;
                        for (int i = 0; i <= loopTo; i++)
                        {
                            // Because & binds tighter than ^, this is the low byte of crc xor the
                            // data byte, so the index is always 0..255.
                            int ix = crc & 0xff ^ myData[i];
                            // Clearing the low byte makes the signed division exact, and the mask
                            // drops sign-extended bits, so this is an unsigned shift right by 8;
                            // for example 0xFFFFFFFF becomes 0x00FFFFFF.
                            crc = (crc & ~0xff) / 0x100 & 16777215;
                            crc = crc ^ _CRC32Table[ix];
                        }
                        bytesRead = fStream.Read(myData, 0, readSize);
                    }
                    fStream.Close();
                    fStream.Dispose();
                    fStream = null;
                    // Conversion.Hex gives uppercase digits without leading zeros, so 0x00ABCDEF
                    // becomes "ABCDEF"; VerifyCRC pads it back to eight digits.
                    this._calcCRC = Conversion.Hex(~crc).ToString();
                }
                catch (Exception ex)
                {
                    // On any read error the result is cleared, the exception is logged, and a
                    // localized message is shown with XXX replaced by the file name.
                    this._calcCRC = string.Empty;
                    GlobalFile.WriteToErrorLog(ex.ToString());
                    if (ex is UnauthorizedAccessException)
                    {
                        Interaction.MsgBox(GlobalFile.Language.GetString("*frmUpdate_UnauthorizedAccess").Replace("XXX", this._name), MsgBoxStyle.Exclamation, GlobalFile.Language.GetString("*frmUpdate_CRCError"));
                    }
                    else if (ex is FileNotFoundException)
                    {
                        Interaction.MsgBox(GlobalFile.Language.GetString("*frmUpdate_FileNotFound").Replace("XXX", this._name), MsgBoxStyle.Exclamation, GlobalFile.Language.GetString("*frmUpdate_CRCError"));
                    }
                    else
                    {
                        Interaction.MsgBox(GlobalFile.Language.GetString("*frmUpdate_GeneralCRCException").Replace("XXX", this._name), MsgBoxStyle.Exclamation, GlobalFile.Language.GetString("*frmUpdate_CRCError"));
                    }
                }
            }
            else
            {
                // A missing temporary file also leaves the result empty, but without a message or
                // log entry.
                this._calcCRC = string.Empty;
            }
        }

        public bool VerifyCRC()
        {
            // The checksum is recomputed from disk on every call.
            this.GetCRC32();
            // Padding to eight digits lets values that differ only in leading zeros match, such as
            // "abcdef" and "00ABCDEF".
            while (this._expCRC.Length < 8)
            {
                this._expCRC = "0" + this._expCRC;
            }
            while (this._calcCRC.Length < 8)
            {
                this._calcCRC = "0" + this._calcCRC;
            }
            // Lowercasing both sides makes the comparison case-insensitive, because Conversion.Hex
            // output is uppercase.
            if (Operators.CompareString(this._expCRC.ToLower(), this._calcCRC.ToLower(), false) == 0)
            {
                this._status = FileStatus.OK;
                return true;
            }
            else
            {
                this._status = FileStatus.Corrupt;
                return false;
            }
        }

        private void CreateCRC32Table()
        {
            UpdateFile._CRC32Table = new int[256 + 1];
            int val = 0;
            do
            {
                int crc = val;
                int bit = 8;
                do
                {
                    if ((crc & 1) != 0)
                    {
                        // The value is even, so the division by 2 is exact, and the mask clears
                        // the sign. This makes it a logical shift right by 1 whose result always
                        // fits an int, so the checked cast cannot throw.
                        crc = checked((int)(unchecked(((crc & ~1) / 2L) & 0x7FFFFFFFL)));
                        crc = crc ^ CRC32Polynomial;
                    }
                    else
                    {
                        crc = checked((int)(unchecked(((crc & ~1) / 2L) & 0x7FFFFFFFL)));
                    }
                    bit = checked(bit - 1);
                }
                while (bit >= 1);
                // The loop fills entries 0 through 255.
                UpdateFile._CRC32Table[val] = crc;
                val = checked(val + 1);
            }
            while (val <= 255);
        }
    }
}
