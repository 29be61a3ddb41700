/*
 * Holds one log record: a comment paired with either a date or a version string, depending on
 * which constructor built it, and renders it as two lines joined by CRLF.
 */
using System;

namespace ValvoTra
{
    public class LogEntry
    {
        #region Ctors

        /// <summary>
        /// Leaves the version null, so GetVersionAndComment then begins with an empty line.
        /// </summary>
        public LogEntry(DateTime d, string c)
        {
            this._date = d;
            this._comment = c;
        }
        /// <summary>
        /// Leaves the date at DateTime's default value, which ToString would then print.
        /// </summary>
        public LogEntry(string v, string c)
        {
            this._version = v;
            this._comment = c;
        }

        #endregion

        #region Methods

        public DateTime GetDate
        {
            get { return this._date; }
        }
        public string GetComment
        {
            get { return this._comment; }
        }
        public string GetVersion
        {
            get { return _version; }
        }
        /// <summary>
        /// Null becomes an empty string here, though the constructors store a null comment as
        /// given.
        /// </summary>
        public void SetComment(string c)
        {
            if (c != null)
                this._comment = c;
            else
                this._comment = string.Empty;
        }

        #endregion

        #region overrides

        public override string ToString()
        {
            return this._date + "\r\n" + this._comment;
        }

        #endregion

        #region privates

        public string GetVersionAndComment()
        {
            return _version + "\r\n" + _comment;
        }
        private DateTime _date;
        private string _comment;
        private string _version;

        #endregion
    }
}
