// Stand-in for zip.exe, the Windows Info-ZIP program that the editor starts from its own folder to
// export a project (032 frmMain_Files: zip -r "archive.zip" vistemp\*). It does what the Windows
// program does before zipping, a path with "\" and a name with * or ? being Windows conventions: the
// "\" become "/" and each name is looked up as Windows would (without regard to case, wildcards
// expanded); then Debian's zip (package zip) writes the archive, its output passed through.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;

static class Zip
{
	static int Main(string[] args)
	{
		List<string> weiter = new List<string>();
		for (int i = 0; i < args.Length; i++)
		{
			string a = args[i].Replace('\\', '/');
			// Schalter und das Archiv (das erste Nicht-Schalter-Argument) bleiben, wie sie sind
			if (a.StartsWith("-") || weiter.Count(w => !w.StartsWith("-")) == 0) weiter.Add(a);
			else weiter.AddRange(Namen(a));
		}
		return Unzip.Starten("zip", weiter);
	}

	// Die Dateien und Ordner, die der Name unter Windows meint: Teile ohne Rücksicht auf die Schreibweise, * und ? als Platzhalter.
	static IEnumerable<string> Namen(string name)
	{
		List<string> treffer = new List<string> { name.StartsWith("/") ? "/" : "" };
		foreach (string teil in name.Split(new[] { '/' }, StringSplitOptions.RemoveEmptyEntries))
		{
			Regex muster = new Regex("^" + Regex.Escape(teil).Replace("\\*", ".*").Replace("\\?", ".") + "$", RegexOptions.IgnoreCase);
			treffer = treffer.SelectMany(t =>
			{
				string ordner = t == "" ? "." : t;
				if (!Directory.Exists(ordner)) return new string[0];
				return Directory.GetFileSystemEntries(ordner).Select(Path.GetFileName).Where(n => muster.IsMatch(n)).Select(n => t == "" ? n : Path.Combine(t, n));
			}).ToList();
		}
		return treffer.Count > 0 ? treffer : new List<string> { name };
	}
}
