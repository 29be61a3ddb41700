' 123_IXLEZO (FlexC alarm panel link, EXE driver DRANETRA_108.EXE): the driver is the TCP server the panel
' calls; the topic gives "<port> Chr(255) <user> Chr(255) <password>". The first job starts the server
' ("serverstate" 1); a panel that connects (here a bare TCP client) makes it 2; on a port that is taken it stays 0.
' Read through the shared memory.
Imports Xunit

Public Class DRANETRA_108_Tests
    <Fact>
    Public Sub LiestServerstatus()
        ' a port that another program holds: the server cannot listen, so the state stays 0
        Dim Belegt As New Net.Sockets.TcpListener(Net.IPAddress.Any, 0)
        Belegt.Start()
        Laufzeit.Kanal(13, 108, "", CType(Belegt.LocalEndpoint, Net.IPEndPoint).Port & Chr(255) & "Zentrale" & Chr(255))
        VDF(6, 44).Wert = 5
        Laufzeit.Auftrag(13, 2, 6, 44, 0, 0, 1, "serverstate", 0)
        Assert.Equal(0, Laufzeit.Warte(6, 44, 0))
        Laufzeit.Beenden(13)
        Belegt.Stop()
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Dim Port As Integer = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
        Laufzeit.Kanal(13, 108, "", Port & Chr(255) & "Zentrale" & Chr(255))
        Laufzeit.Auftrag(13, 2, 6, 44, 0, 0, 1, "serverstate", 0)
        Assert.Equal(1, Laufzeit.Warte(6, 44, 1))
        Dim Zentrale As Net.Sockets.TcpClient = Nothing
        Assert.True(TreiberC.Bis(Function()
                                     Try
                                         If Zentrale Is Nothing Then Zentrale = New Net.Sockets.TcpClient("127.0.0.1", Port)
                                     Catch ex As Net.Sockets.SocketException
                                     End Try
                                     Laufzeit.Auftrag(13, 2, 6, 44, 0, 0, 1, "serverstate", 0)
                                     Threading.Thread.Sleep(200)
                                     Return VDF(6, 44).Wert = 2
                                 End Function))
        Zentrale.Close()
        Laufzeit.Beenden(13)
    End Sub
End Class
