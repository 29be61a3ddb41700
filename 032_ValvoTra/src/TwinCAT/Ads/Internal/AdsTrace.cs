/*
 * Static trace helper whose two WriteLine overloads carry Conditional("TRACE"), so calls to them
 * are removed at compile time unless the TRACE symbol is defined.
 */
using System.Diagnostics;


namespace TwinCAT.Ads.Internal
{
    internal class AdsTrace
    {
        static int priorityLevel = 1;

        /// <summary>
        /// Gets or sets the priority level of trace messages.
        /// </summary>
        static public int PriorityLevel
        {
            get { return priorityLevel; }
            set { priorityLevel = value; }
        }

        [Conditional("TRACE")]
        static public void WriteLine(string message)
        {
            // Passes the shared static level as the priority, so a change to PriorityLevel applies
            // to every later single-argument call.
            WriteLine(message, priorityLevel);
        }

        [Conditional("TRACE")]
        static public void WriteLine(string message, int priority)
        {
        }
    }
}
