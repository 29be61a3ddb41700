using System.Diagnostics;
using System.Windows.Forms;
using TwinCAT.Ads.Internal;
using TwinCAT.Ads.Tracing;

namespace TwinCAT.Ads
{
	/// <summary>
	/// Defines global members and resources for the TwinCAT.Ads module
	/// </summary>
	public static class Module
	{
        /// <summary>
        /// the static trace source object for ads client messages
        /// </summary>
        public static TcTraceSource Trace;

        static Module()
        {
            // Only Warning, Error and Critical messages pass by default.
            Trace = new TcTraceSource("AdsTraceSource", TraceSourceIds.ADS, SourceLevels.Warning);
        }

        /// <summary>
        /// Returns the directory of the application's executable.
        /// </summary>
        static public string ApplicationPath
        {
            get
            {
                // Directory of the host executable, which may differ from DllDirectoryPath.
                string path = Application.ExecutablePath;
                string dir = System.IO.Path.GetDirectoryName(path);
                return dir;
            }

        }

		/// <summary>
		/// Returns the path to the dll directory
		/// </summary>
		static public string DllDirectoryPath
		{
			get
			{
                // Uses the location of the assembly holding this class, not the executable.
                System.Reflection.Assembly a = System.Reflection.Assembly.GetExecutingAssembly();
                string dir = System.IO.Path.GetDirectoryName(a.Location);
				return dir;
			}
		}
	}
}
