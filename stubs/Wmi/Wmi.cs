// Stand-in for WMI (System.Management): the members that 138_cFB (FB_EXE_WORKLOAD) calls. Mono's
// System.Management throws NotImplementedException and Linux has no WMI service, so the one query
// the block makes, "SELECT * FROM Win32_PerfFormattedData_PerfProc_Process" on root\CIMV2, is
// answered from /proc: a row per running process and the "_Total" row, with the properties the
// block reads (Name, IDProcess, HandleCount, PercentProcessorTime, ElapsedTime, WorkingSetPrivate).
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Text.RegularExpressions;

namespace System.Management
{
	public class ManagementException : Exception
	{
		public ManagementException(string meldung) : base(meldung) { }
	}

	public class ManagementObject
	{
		private readonly Dictionary<string, object> m_Werte = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);

		internal ManagementObject(string name, uint pid, uint handles, ulong prozent, ulong sekunden, ulong privat)
		{
			m_Werte["Name"] = name;
			m_Werte["IDProcess"] = pid;
			m_Werte["HandleCount"] = handles;
			m_Werte["PercentProcessorTime"] = prozent;
			m_Werte["ElapsedTime"] = sekunden;
			m_Werte["WorkingSetPrivate"] = privat;
		}

		public object this[string propertyName]
		{
			get
			{
				object wert;
				if (!m_Werte.TryGetValue(propertyName, out wert)) throw new ManagementException("Not found");
				return wert;
			}
		}
	}

	public class ManagementObjectSearcher : IDisposable
	{
		// /proc gives times in clock ticks of USER_HZ, which is 100 on Linux.
		private const double Takt = 100.0;
		// CPU ticks of each process (pid:start) at the last query: the CPU share is the rise since then.
		private static Dictionary<string, double[]> s_Vorher = new Dictionary<string, double[]>();
		private readonly string m_Scope;
		private readonly string m_Abfrage;

		public ManagementObjectSearcher(string scope, string queryString)
		{
			m_Scope = scope;
			m_Abfrage = queryString;
		}

		public IEnumerable<ManagementObject> Get()
		{
			if (!string.Equals(m_Scope, @"root\CIMV2", StringComparison.OrdinalIgnoreCase)) throw new ManagementException("Invalid namespace");
			if (!Regex.IsMatch(m_Abfrage, @"^\s*SELECT\s+\*\s+FROM\s+Win32_PerfFormattedData_PerfProc_Process\s*$", RegexOptions.IgnoreCase)) throw new ManagementException("Invalid class");
			double jetzt = Zahl(File.ReadAllText("/proc/uptime").Split(' ')[0]);
			var zeilen = new List<ManagementObject>();
			var namen = new Dictionary<string, int>(StringComparer.OrdinalIgnoreCase);
			var neu = new Dictionary<string, double[]>();
			uint sH = 0; ulong sP = 0, sS = 0, sM = 0;
			var prozesse = Process.GetProcesses();
			Array.Sort(prozesse, (a, b) => a.Id.CompareTo(b.Id));
			foreach (Process p in prozesse)
			{
				int pid = p.Id;
				string ordner = "/proc/" + pid + "/";
				string name;
				string[] stat;
				try
				{
					name = Path.GetFileName(p.ProcessName);
					string s = File.ReadAllText(ordner + "stat");
					// Fields after the command in brackets: [0] = field 3 (state), utime 14, stime 15, starttime 22.
					stat = s.Substring(s.LastIndexOf(')') + 2).Split(' ');
				}
				catch (Exception) { continue; }
				finally { p.Dispose(); }
				double ticks = Zahl(stat[11]) + Zahl(stat[12]);
				double start = Zahl(stat[19]) / Takt;
				string schluessel = pid + ":" + stat[19];
				double[] vorher;
				// Without an earlier query the share is the average over the process's life.
				if (!s_Vorher.TryGetValue(schluessel, out vorher) || jetzt <= vorher[1]) vorher = new double[] { 0, start };
				neu[schluessel] = new double[] { ticks, jetzt };
				ulong prozent = (ulong)Math.Round(Math.Max(0, (ticks - vorher[0]) / Takt / Math.Max(jetzt - vorher[1], 0.01) * 100));
				uint handles = 0;
				try { handles = (uint)Directory.GetFileSystemEntries(ordner + "fd").Length; } catch (Exception) { }
				// Private working set: the resident anonymous memory (RssAnon, kB) of /proc/<pid>/status.
				ulong privat = 0;
				try
				{
					foreach (string zeile in File.ReadAllLines(ordner + "status"))
						if (zeile.StartsWith("RssAnon:")) privat = (ulong)Zahl(zeile.Substring(8).Trim().Split(' ')[0]) * 1024;
				}
				catch (Exception) { }
				ulong sekunden = (ulong)Math.Max(0, jetzt - start);
				// Several processes of one name are told apart as name, name#1, name#2, ...
				int n;
				namen.TryGetValue(name, out n);
				namen[name] = n + 1;
				zeilen.Add(new ManagementObject(n == 0 ? name : name + "#" + n, (uint)pid, handles, prozent, sekunden, privat));
				sH += handles; sP += prozent; sS += sekunden; sM += privat;
			}
			s_Vorher = neu;
			zeilen.Add(new ManagementObject("_Total", 0, sH, sP, sS, sM));
			return zeilen;
		}

		private static double Zahl(string s)
		{
			return double.Parse(s, CultureInfo.InvariantCulture);
		}

		public void Dispose() { }
	}
}
