/*
 * Converts between whole-millisecond counts limited to the unsigned 32-bit range, TimeSpan values
 * and duration strings such as "1d_2h3m4s5ms". A string is parsed by a regular expression into a
 * millisecond count, which the numeric overload splits into TimeSpan fields. ToString goes the
 * other way and folds days and hours into minutes.
 */
using System;
using System.Globalization;
using System.Text.RegularExpressions;

namespace TwinCAT.Ads.Internal
{
	/// <summary>
	/// Calculations between System.TimeSpan or string and UInt32
	/// </summary>
	public class PlcOpenTimeConverter
	{
		/// <summary>
		/// Converts a TimeSpan struct to a unsigned int representation.
		/// </summary>
		/// <param name="timeSpan"></param>
		/// <returns></returns>
		public static long ToTicks(TimeSpan timeSpan)
		{
			// Only whole milliseconds are counted, so sub-millisecond ticks are dropped; e.g. 1 h
			// 2 min 3.004 s gives 3723004.
			return (uint)(timeSpan.Days * 86400000 +
				timeSpan.Hours * 3600000 +
				timeSpan.Minutes * 60000 +
				timeSpan.Seconds * 1000 +
				timeSpan.Milliseconds);
		}

		/// <summary>
		/// Converts a unsigned int representation to a TimeSpan struct.
		/// </summary>
		/// <param name="ticks"></param>
		/// <returns></returns>
		public static System.TimeSpan ToTimeSpan(long ticks)
		{
			// Only counts from 0 through 4294967295 are accepted.
			if (ticks < 0 || ticks > 0xFFFFFFFF) throw new ArgumentOutOfRangeException();
			uint d, h, m, s, ms;

			// Successive division and remainder split the count; e.g. 90061001 yields 1 d, 1 h, 1
			// min, 1 s, 1 ms.
			d = (uint)ticks / 86400000;
			uint t = (uint)ticks % 86400000;
			h = t / 3600000;
			t = t % 3600000;
			m = t / 60000;
			t = t % 60000;
			s = t / 1000;
			t = t % 1000;
			ms = t;

			return new System.TimeSpan((int)d, (int)h, (int)m, (int)s, (int)ms);
		}

		/// <summary>
		/// Converts a string representation to a TimeSpan struct
		/// </summary>
		/// <param name="str"></param>
		/// <returns></returns>
		public static System.TimeSpan ToTimeSpan(string str)
		{
			// The string is reduced to milliseconds first, then the numeric overload builds the
			// TimeSpan.
			long t = ToTicks(str);
			return ToTimeSpan(t);
		}

		internal static string ToString(long ticks)
		{
			System.TimeSpan ts = ToTimeSpan(ticks);
			// 90061001 prints as "1501m1s1ms", since (1*24+1)*60+1 = 1501.
			return String.Format(
				"{0}m{1}s{2}ms",
				((ts.Days * 24 + ts.Hours) * 60 + ts.Minutes),
				ts.Seconds, ts.Milliseconds);
		}

		internal static long ToTicks(string s)
		{
			// Units are optional but must appear in the order d, h, m, s, ms, each allowing a
			// fraction and a trailing underscore; (?!s) stops the "m" of "ms" being read as
			// minutes.
			Regex r = new Regex(@"((?<day>\d+(\.\d*)?)d_?)?((?<hour>\d+(\.\d*)?)h_?)?((?<min>\d+(\.\d*)?)m(?!s)_?)?((?<sec>\d+(\.\d*)?)s_?)?((?<msec>\d+(\.\d*)?)ms_?)?");
			Match m = r.Match(s);
			// The pattern can match a shorter prefix, so the full length is required to reject
			// trailing text.
			if (m.Success && m.Length == s.Length)
			{
				double day = 0.0;
				double hour = 0.0;
				double min = 0.0;
				double sec = 0.0;
				double msec = 0.0;
				if (m.Groups["day"].Length > 0)
				{
					day = Double.Parse(m.Groups["day"].Value, CultureInfo.InvariantCulture);
				}
				if (m.Groups["hour"].Length > 0)
				{
					hour = Double.Parse(m.Groups["hour"].Value, CultureInfo.InvariantCulture);
				}
				if (m.Groups["min"].Length > 0)
				{
					min = Double.Parse(m.Groups["min"].Value, CultureInfo.InvariantCulture);
				}
				if (m.Groups["sec"].Length > 0)
				{
					sec = Double.Parse(m.Groups["sec"].Value, CultureInfo.InvariantCulture);
				}
				if (m.Groups["msec"].Length > 0)
				{
					msec = Double.Parse(m.Groups["msec"].Value, CultureInfo.InvariantCulture);
				}
				// Fractions are summed as doubles before truncation; e.g. "1.5m" gives 90000.
				uint ticks = (uint)(day * 86400000.0 + hour * 3600000.0 + min * 60000.0 + sec * 1000.0 + msec);
				return ticks;
			}
			throw new System.FormatException();
		}
	}
}
