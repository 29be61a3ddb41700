using System;

namespace ValvoTra
{
    /// <summary>
    /// Holds one entry of a directory listing.
    /// </summary>
    public class FTPDirectoryListItem
    {
        public string Name;
        public DateTime DateTime;
        public bool IsDirectory;
        public long Size;
    }
}
