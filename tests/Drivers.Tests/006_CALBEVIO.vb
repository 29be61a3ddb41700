' 006_CALBEVIO (Siveillance Intrusion panel over SSH, EXE driver DRANETRA_113.EXE). There is no SSH stand-in
' (SSH.NET logs on with a password, so a panel would need a system account); its read path is the other
' drivers' (job word 3, answer words 7/8 in the job write map). Here the panel's port is closed: the driver
' answers with error 10001, and DRANETRA_Type_EXE hands that to the runtime's DRANETRA_Fehler, which marks
' the variable's value invalid.
Imports Xunit

Public Class DRANETRA_113_Tests
    <Fact>
    Public Sub MeldetFehlerOhneZentrale()
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Dim Port As Integer = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
        Laufzeit.Kanal(5, 113, "127.0.0.1", Port & Chr(255) & "callaro" & Chr(255))
        VDF(6, 48).ValidOnlineValue = True
        Laufzeit.Auftrag(5, 2, 6, 48, 0, 0, 1, "list areas", 0)
        Assert.True(TreiberC.Bis(Function() Not VDF(6, 48).ValidOnlineValue))
        Laufzeit.Beenden(5)
    End Sub
End Class
