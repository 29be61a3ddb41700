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
        Laufzeit.Auftrag(0, 3, 6, 7, 5, 0, 1, "", 0, 1)
        Assert.Equal("1", IO.File.ReadAllText(Pins).Substring(5, 1))
        Laufzeit.Beenden(0)
    End Sub
End Class
