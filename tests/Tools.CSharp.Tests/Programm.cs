/*
 * Runs a built program under mono in a given working folder and returns its exit code, stdout and
 * stderr. NeuerOrdner gives each test an empty temp folder.
 */
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;

namespace Tools.CSharp.Tests
{
	// Starts one of the programs built beside the tests under mono, as its README command does.
	internal static class Programm
	{
		internal static (int Code, string Aus, string Fehler) Starten(string Exe, string Argument, string Ordner, IDictionary<string, string> Umgebung = null)
		{
			// The argument goes inside one pair of quotes, so embedded quotes split it: HardLock"
			// "SoftLock arrives as two arguments.
			var psi = new ProcessStartInfo("mono", "\"" + Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, Exe) + "\" \"" + Argument + "\"")
			{
				UseShellExecute = false,
				RedirectStandardOutput = true,
				RedirectStandardError = true,
				WorkingDirectory = Ordner
			};
			if (Umgebung != null)
				foreach (var e in Umgebung) psi.EnvironmentVariables[e.Key] = e.Value;
			using (var p = Process.Start(psi))
			{
				// Stderr is read asynchronously while stdout is drained, so a full pipe cannot
				// stall the child.
				var Fehler = p.StandardError.ReadToEndAsync();
				string Aus = p.StandardOutput.ReadToEnd();
				p.WaitForExit();
				return (p.ExitCode, Aus, Fehler.Result);
			}
		}

		internal static string NeuerOrdner()
		{
			string d = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
			Directory.CreateDirectory(d);
			return d;
		}
	}
}
