' 129_DRANETRA79w (UDP Universal): the device is a UDP echo (AsciiGeraet.Echo) on loopback.

Imports Xunit

Public Class DRANETRA_79w_Tests
    <Fact>
    Public Sub SendetUndEmpfaengtDatagramm()
        Using New UdpGeraet(AddressOf AsciiGeraet.Echo, 21001)
            Laufzeit.Kanal(0, 79, "127.0.0.1", "21001/21002")
            Laufzeit.Auftrag(0, 3, 5, 28, 0, 0, 2, "send", 0, &H4142, &H4344)
            Threading.Thread.Sleep(300)
            Laufzeit.Auftrag(0, 2, 5, 28, 0, 0, 2, "receive", 0)
            Assert.Equal(&H4142, Laufzeit.Warte(5, 28, &H4142))
            Laufzeit.Beenden(0)
        End Using
    End Sub
End Class
