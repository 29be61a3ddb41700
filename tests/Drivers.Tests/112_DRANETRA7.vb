' 112_DRANETRA7 (IBH SoftSPS): the soft PLC's memory is the stand-in PLC32.DLL (stubs/PLC32) beside the driver.

Imports Xunit

Public Class DRANETRA_7_Tests
    <Fact>
    Public Sub SchreibtUndLiestDatenbaustein()
        Laufzeit.Kanal(0, 7)
        Laufzeit.Auftrag(0, 3, 6, 18, 5, 10, 2, "", 0, 1234, 42)
        Laufzeit.Auftrag(0, 2, 6, 19, 5, 12, 1, "", 0)
        Assert.Equal(42, Laufzeit.Warte(6, 19, 42))
        Laufzeit.Beenden(0)
    End Sub

    <Fact>
    Public Sub ZaehltAbgewiesenesSchreibenNichtAlsGut()
        ' The soft PLC has no data block 2000: the write fails, and no good job may be counted.
        Laufzeit.Kanal(0, 7)
        Dim Gute As Long = CALROZO.ModGlobal.Kanal_Info(0).GuteAufträge
        Laufzeit.Auftrag(0, 3, 6, 20, 2000, 0, 1, "", 0, 5)
        Assert.Equal(Gute, CALROZO.ModGlobal.Kanal_Info(0).GuteAufträge)
        Laufzeit.Beenden(0)
    End Sub
End Class
