/*
 * Turns one line of an FTP directory listing into a record of name, timestamp, directory flag and
 * size. Parse tries the Unix pattern first, then the DOS pattern, and if neither matches it puts
 * the whole line into Name and leaves the other fields at their defaults.
 */
using System;
using System.Globalization;
using System.Text.RegularExpressions;

namespace ValvoTra
{
    public class FTPDirectoryListItem
    {
        public string Name;
        public DateTime DateTime;
        public bool IsDirectory;
        public long Size;

        /// <summary>
        /// Eine Zeile der FTP-Ordnerliste, im Unix-Format ("drwxr-xr-x 1 u g 4096 Jan 01 12:00 Name")
        /// oder im DOS-Format ("01-01-20 12:00PM &lt;DIR&gt; Name").
        /// </summary>
        public static FTPDirectoryListItem Parse(string zeile)
        {
            FTPDirectoryListItem item = new FTPDirectoryListItem();
            // Groups: 1 is the type letter, 2 the size, 3 the month, day and time or year, and 4
            // the rest of the line as the name, spaces included.
            Match m = Regex.Match(zeile, @"^([d-])\S{9}\s+\S+\s+\S+\s+\S+\s+(\d+)\s+(\w{3}\s+\d{1,2}\s+[\d:]{4,5})\s+(.+)$");
            if (m.Success)
            {
                item.IsDirectory = m.Groups[1].Value == "d";
                // A digit run too large for long throws OverflowException to the caller.
                item.Size = long.Parse(m.Groups[2].Value);
                string[] formate = { "MMM d HH:mm", "MMM dd HH:mm", "MMM d yyyy", "MMM dd yyyy" };
                // Runs of spaces collapse to one, so "Jan  1 12:00" fits "MMM d HH:mm". If no
                // format fits, TryParseExact sets DateTime to DateTime.MinValue.
                DateTime.TryParseExact(Regex.Replace(m.Groups[3].Value, @"\s+", " "), formate, CultureInfo.InvariantCulture, DateTimeStyles.None, out item.DateTime);
                item.Name = m.Groups[4].Value;
                return item;
            }
            m = Regex.Match(zeile, @"^(\d{2}-\d{2}-\d{2,4}\s+\d{2}:\d{2}(?:AM|PM)?)\s+(<DIR>|\d+)\s+(.+)$", RegexOptions.IgnoreCase);
            if (m.Success)
            {
                DateTime.TryParse(m.Groups[1].Value, CultureInfo.InvariantCulture, DateTimeStyles.None, out item.DateTime);
                item.IsDirectory = m.Groups[2].Value.ToUpper() == "<DIR>";
                // Directories keep Size at 0; only numeric entries are parsed.
                if (!item.IsDirectory) item.Size = long.Parse(m.Groups[2].Value);
                item.Name = m.Groups[3].Value;
                return item;
            }
            item.Name = zeile;
            return item;
        }
    }
}
