// Stand-in for unzip.exe, the Windows Info-ZIP program that the editor starts from its own folder to
// import a project (032 frmMain.ProjektImport.cs: unzip "archive.zip" -d "folder"): Debian's unzip (package
// unzip) does the work, its output passed through.
using System;
using System.Collections.Generic;
using System.Diagnostics;

static class Unzip
{
	static int Main(string[] args)
	{
		return Starten("unzip", args);
	}

	// Startet das Programm aus dem Paket mit den Argumenten; seine Ausgabe geht an die eigene.
	public static int Starten(string programm, IEnumerable<string> args)
	{
		ProcessStartInfo psi = new ProcessStartInfo(programm) { UseShellExecute = false, RedirectStandardOutput = true };
		foreach (string a in args) psi.Arguments += " \"" + a.Replace("\\", "\\\\").Replace("\"", "\\\"") + "\"";
		using (Process p = Process.Start(psi))
		{
			string zeile;
			while ((zeile = p.StandardOutput.ReadLine()) != null) Console.WriteLine(zeile);
			p.WaitForExit();
			return p.ExitCode;
		}
	}
}
