' 024_DRANETRA78 (VTP-IC IO, DRANETRA_80): the panel PC's I/O board and temperature sensor are the
' native stand-ins stubs/GFDigitalIO and stubs/GFTempApi, wired to files that this test sets and reads.

Imports Xunit

Public Class DRANETRA_80_Tests
    <Fact>
    Public Sub LiestEingangUndTemperaturSchreibtAusgang()
        Dim Pins As String = IO.Path.GetTempFileName(), Sensor As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(Pins, "01")
        IO.File.WriteAllText(Sensor, "23.1")
        Environment.SetEnvironmentVariable("GFDIGITALIO", Pins)
        Environment.SetEnvironmentVariable("GFTEMPAPI", Sensor)
        Laufzeit.Kanal(0, 80)
        Laufzeit.Auftrag(0, 2, 6, 5, 1, 0, 1, "", 0)
        Assert.Equal(1, Laufzeit.Warte(6, 5, 1))
        Laufzeit.Auftrag(0, 2, 6, 6, 32000, 0, 2, "", 0)
        Dim Wort As Short = BitConverter.ToInt16(BitConverter.GetBytes(23.1F), 0)
        Assert.Equal(Wort, Laufzeit.Warte(6, 6, Wort))
        ' A sensor in the fixed-point format Q8.7: 25 and 127/128 degrees is 25.9921875, not 25.127.
        IO.File.WriteAllText(Sensor, "Q" & (25 * 128 + 127))
        Laufzeit.Auftrag(0, 2, 6, 6, 32000, 0, 2, "", 0)
        Wort = BitConverter.ToInt16(BitConverter.GetBytes(25.9921875F), 0)
        Assert.Equal(Wort, Laufzeit.Warte(6, 6, Wort))
        ' Below zero the word is two's complement: raw -257 is -2.0078125 degrees, not 253.99.
        IO.File.WriteAllText(Sensor, "Q-257")
        Laufzeit.Auftrag(0, 2, 6, 6, 32000, 0, 2, "", 0)
        Wort = BitConverter.ToInt16(BitConverter.GetBytes(-2.0078125F), 0)
        Assert.Equal(Wort, Laufzeit.Warte(6, 6, Wort))
        Laufzeit.Auftrag(0, 3, 6, 7, 5, 0, 1, "", 0, 1)
        Assert.Equal("1", IO.File.ReadAllText(Pins).Substring(5, 1))
        ' A write order from a host array too short for its 256 data words fails as a job; the next order still runs.
        Dim Schlecht As Integer = CALROZO.ModGlobal.Kanal_Info(0).SchlechteAufträge
        Dim Kurz(40) As Short
        Kurz(1) = 3 : Kurz(13) = 6 : Kurz(14) = 8
        CALROZO.ModGlobal.RemoteKanal(0).DRANETRA_Auftrag(1, Kurz, "", "", "")
        Assert.True(TreiberC.Bis(Function() CALROZO.ModGlobal.Kanal_Info(0).SchlechteAufträge > Schlecht))
        Laufzeit.Auftrag(0, 2, 6, 8, 1, 0, 1, "", 0)
        Assert.Equal(1, Laufzeit.Warte(6, 8, 1))
        Laufzeit.Beenden(0)
    End Sub
End Class
