' 129_DRANETRA79w (UDP Universal): the device is a UDP echo (AsciiGeraet.Echo) on loopback.

Imports Xunit

Public Class DRANETRA_79w_Tests
    <Fact>
    Public Sub SendetUndEmpfaengtDatagramm()
        ' The echo listens on 21001, the first port of the channel topic "21001/21002".
        Using New UdpGeraet(AddressOf AsciiGeraet.Echo, 21001)
            Laufzeit.Kanal(0, 79, "127.0.0.1", "21001/21002")
            Laufzeit.Auftrag(0, 3, 5, 28, 0, 0, 2, "send", 0, &H4142, &H4344)
            ' The pause gives the echoed datagram time to arrive before the receive job reads it.
            Threading.Thread.Sleep(300)
            Laufzeit.Auftrag(0, 2, 5, 28, 0, 0, 2, "receive", 0)
            ' The first word of the echoed datagram comes back as the value.
            Assert.Equal(&H4142, Laufzeit.Warte(5, 28, &H4142))
            Laufzeit.Beenden(0)
        End Using
    End Sub

    <Fact>
    Public Sub MeldetStatusNachDemSendenAlsEreignis()
        Using New UdpGeraet(AddressOf AsciiGeraet.Echo, 21005)
            Dim k As Schnittstellen.iDRANETRA_Type = Laufzeit.Kanal(0, 79, "127.0.0.1", "21005/21006")
            ' A status read with refresh mode 2 registers 5/29 for the status event.
            Dim s_arr(300) As Short
            ' Elements 13 and 14 name the target 5/29, and element 26 holds refresh mode 2.
            s_arr(1) = 2 : s_arr(13) = 5 : s_arr(14) = 29 : s_arr(25) = 1 : s_arr(26) = 2
            k.DRANETRA_Auftrag(1, s_arr, "127.0.0.1", "21005/21006", "status")
            Laufzeit.Auftrag(0, 3, 5, 28, 0, 0, 1, "send", 0, &H4142)
            ' The status becomes 1 after the send, and it reaches 5/29 as an event without a
            ' further read.
            Assert.Equal(1, Laufzeit.Warte(5, 29, 1))
            Laufzeit.Beenden(0)
        End Using
    End Sub
End Class
