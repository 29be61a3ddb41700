' 056_DRANETRA83 (VTP-SUSI IO): the panel PC's board is the native stand-in stubs/SUSI.

Imports Xunit

Public Class DRANETRA_83_Tests
    <Fact>
    Public Sub SchaltetLedUndHelligkeit()
        Laufzeit.Kanal(0, 83)
        Laufzeit.Auftrag(0, 2, 6, 8, 6, 0, 1, "", 0)
        Assert.Equal(8, Laufzeit.Warte(6, 8, 8))
        Laufzeit.Auftrag(0, 3, 6, 9, 0, 3, 1, "", 0, 1)
        Laufzeit.Auftrag(0, 2, 6, 10, 0, 3, 1, "", 0)
        Assert.Equal(1, Laufzeit.Warte(6, 10, 1))
        Laufzeit.Auftrag(0, 3, 6, 11, 3, 0, 1, "", 0, 100)
        Laufzeit.Auftrag(0, 2, 6, 12, 3, 0, 1, "", 0)
        Assert.Equal(100, Laufzeit.Warte(6, 12, 100))
        Laufzeit.Beenden(0)
    End Sub
End Class
