using System.Collections.Generic;
using System.IO;
using System.Text.RegularExpressions;
using Xunit;

namespace Tools.CSharp.Tests
{
	// SetCompatibility writes and deletes the AppCompat layer values; mono keeps HKLM in files
	// under MONO_REGISTRY_PATH, which each test points at its own folder.
	public class SetCompatibilityTests
	{
		private static readonly string Layers = Path.Combine("LocalMachine", "software", "microsoft", "windows nt", "currentversion", "appcompatflags");

		private static (string Ordner, Dictionary<string, string> Umgebung) Vorbereiten()
		{
			string Ordner = Programm.NeuerOrdner();
			// The AppCompatFlags key that Windows already has; the folder name is upper case,
			// because mono's registry, unlike Windows', compares value names with case.
			Directory.CreateDirectory(Path.Combine(Ordner, "reg", Layers));
			Directory.CreateDirectory(Path.Combine(Ordner, "CALLARO"));
			return (Ordner, new Dictionary<string, string> { { "MONO_REGISTRY_PATH", Path.Combine(Ordner, "reg") } });
		}

		[Fact]
		public void Setzen_LegtLayersAnUndSchreibtAlleFuenfProgramme()
		{
			var (Ordner, Umgebung) = Vorbereiten();
			var r = Programm.Starten("SetCompatibility.exe", "CALLARO", Ordner, Umgebung);

			Assert.Equal(5, Regex.Matches(r.Aus, "Set Compatibility for").Count);
			string Werte = File.ReadAllText(Path.Combine(Ordner, "reg", Layers, "layers", "values.xml"));
			// The first file finds no Layers key and creates it; it gets the same layers as the others.
			Assert.Matches("CALLARO/VOKSERVER.EXE\"[^>]*>WINXPSP3 RUNASADMIN<", Werte);
			Assert.Matches("CALLARO/VOKLIGHTD.EXE\"[^>]*>WINXPSP3 RUNASADMIN<", Werte);
		}

		[Fact]
		public void Loeschen_EntferntDieWerte()
		{
			var (Ordner, Umgebung) = Vorbereiten();
			Programm.Starten("SetCompatibility.exe", "CALLARO", Ordner, Umgebung);
			var r = Programm.Starten("SetCompatibility.exe", "\\DELETE CALLARO", Ordner, Umgebung);

			Assert.Contains("all keys removed for CALLARO/", r.Aus);
			Assert.DoesNotContain("exception", r.Aus);
			Assert.DoesNotContain("VOK", File.ReadAllText(Path.Combine(Ordner, "reg", Layers, "layers", "values.xml")));
		}

		[Fact]
		public void Setzen_SchreibenScheitert_MeldetDenFehler()
		{
			var (Ordner, Umgebung) = Vorbereiten();
			// A file where the Layers key would go: the key can be neither opened nor created.
			File.WriteAllText(Path.Combine(Ordner, "reg", Layers, "layers"), "");
			var r = Programm.Starten("SetCompatibility.exe", "CALLARO", Ordner, Umgebung);

			Assert.DoesNotContain("Set Compatibility for", r.Aus);
			Assert.Equal(5, Regex.Matches(r.Aus, "exception at ").Count);
		}

		[Fact]
		public void Setzen_FehlenderOrdner_SchreibtNichts()
		{
			var (Ordner, Umgebung) = Vorbereiten();
			var r = Programm.Starten("SetCompatibility.exe", "FEHLT", Ordner, Umgebung);

			Assert.Contains("directory did not exist :FEHLT/", r.Aus);
			Assert.False(Directory.Exists(Path.Combine(Ordner, "reg", Layers, "layers")));
		}
	}
}
