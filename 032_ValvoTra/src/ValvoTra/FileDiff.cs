/*
 * Holds one file's name and its size in each of two compared file lists, so mismatches can be
 * reported.
 */
using System.Net.NetworkInformation;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace ValvoTra
{
    public struct FileDiff
    {
        public string filename;
        /// <summary>
        /// Set to -1 by CompareXMLFiles when the first list lacks this file or its size won't
        /// parse.
        /// </summary>
        public long size1;
        public long size2;

        public FileDiff(string name, long sz1, long sz2)
        {
            this.filename = name;
            this.size1 = sz1;
            this.size2 = sz2;
        }
    }
}
