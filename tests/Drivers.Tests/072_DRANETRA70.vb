' 072_DRANETRA70 (ASCII over TCP): a device stand-in on loopback that sends back each text it receives.

Imports Xunit

Public Module AsciiGeraet
    Public Function Echo(ByVal p As List(Of Byte)) As Byte()
        If p.Count = 0 Then Return Nothing
        Dim r() As Byte = p.ToArray
        p.Clear()
        Return r
    End Function
End Module

Public Class DRANETRA_70_Tests
    <Fact>
    Public Sub SendetTextUndEmpfaengtAntwort()
        Using t As New TcpGeraet(AddressOf AsciiGeraet.Echo)
            Laufzeit.Kanal(0, 70, "127.0.0.1", t.Port.ToString)
            Laufzeit.Auftrag(0, 3, 6, 9, 0, 0, 2, "send", 0, &H4142, &H4344)
            ' A job for a station with no client yet (127.0.0.2, where nothing listens) leaves the channel working.
            Laufzeit.Auftrag(0, 3, 6, 10, 0, 0, 1, "send", 1, 0)
            Threading.Thread.Sleep(300)
            Laufzeit.Auftrag(0, 2, 6, 9, 0, 0, 2, "receive", 0)
            Assert.Equal(&H4142, Laufzeit.Warte(6, 9, &H4142))
            Laufzeit.Beenden(0)
        End Using
    End Sub
End Class
