/*
 * Declares event arguments that carry one log message, plus an empty class Args.
 */
using System;

namespace Honeywell.Isom.ThirdParty.IsomHelperLib
{
    class Args
    {
        public Args()
        { }  
    }

    public class LogEventArgs : EventArgs
    {
        public string Message { get; set; }
        public LogEventArgs()
        { }
    }
}
