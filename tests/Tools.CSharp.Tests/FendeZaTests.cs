using Xunit;

namespace Tools.CSharp.Tests
{
	// FendeZa sets CALLARO_Lock in the user's scope when the user is no administrator (mono keeps
	// user and machine variables nowhere, so only the branch and its messages can be seen here).
	public class FendeZaTests
	{
		[Fact]
		public void Setzen_OhneAdminrechte_NimmtBenutzerbereich()
		{
			var r = Programm.Starten("FendeZa.exe", "HardLock", Programm.NeuerOrdner());

			Assert.Equal(0, r.Code);
			Assert.StartsWith("setting user environment-variable: 'CALLARO_Lock'", r.Aus);
			Assert.Equal("", r.Fehler);
		}

		[Fact]
		public void OhneWert_MeldetFalscheArgumentzahl()
		{
			var r = Programm.Starten("FendeZa.exe", "HardLock\" \"SoftLock", Programm.NeuerOrdner());

			Assert.Contains("ERROR: invalid number of arguments!", r.Fehler);
			Assert.Equal("", r.Aus);
		}
	}
}
