' 079_DRANETRA89 (MQTT client, DRANETRA_89): Debian's mosquitto broker on a loopback port; one channel
' publishes a value (retained), a second channel of the same driver subscribes and reads it.

Imports Xunit

Public Class DRANETRA_89_Tests
    <Theory>
    <InlineData(0)>
    <InlineData(130)>
    Public Sub VeroeffentlichtUndLiestUeberBroker(ByVal Zusatz As Integer)
        ' A topic of 130 more characters needs two remaining-length bytes in SUBSCRIBE and PUBLISH.
        Dim Topic As String = "calrozo/wert" & New String("t"c, Zusatz)
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Dim Port As Integer = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
        Dim Broker As Process = Process.Start(New ProcessStartInfo("mosquitto", "-p " & Port) With {.UseShellExecute = False})
        Try
            Assert.True(TreiberC.Bis(Function() Erreichbar(Port)))
            Laufzeit.Kanal(1, 89, "127.0.0.1:" & Port, "schreiber")
            Laufzeit.Kanal(0, 89, "127.0.0.1:" & Port, "leser")
            ' The driver connects in the background: a publish before its connection is lost, so it is sent again.
            Assert.True(TreiberC.Bis(Function()
                                         Laufzeit.Auftrag(1, 3, 6, 15, 0, 0, 1, Topic, 0, CShort(4711 + Zusatz))
                                         Laufzeit.Auftrag(0, 2, 6, 16, 0, 0, 1, Topic, 0)
                                         Return CALROZO.ModGlobal.VDF(6, 16).Wert = 4711 + Zusatz
                                     End Function))
            Laufzeit.Beenden(0)
            Laufzeit.Beenden(1)
        Finally
            Broker.Kill()
        End Try
    End Sub

    Private Shared Function Erreichbar(ByVal Port As Integer) As Boolean
        Try
            Using c As New Net.Sockets.TcpClient("127.0.0.1", Port)
                Return True
            End Using
        Catch
            Return False
        End Try
    End Function
End Class
