' 081_DRANETRA94, the EXE half (LITECOM REST + MQTT client, DRANETRA_94.EXE, taken by initKanäle before the DLL
' half): the first job starts its MQTT link, TLS on port 8883 to the server name, with user and token from the
' topic. The broker is Debian's mosquitto with a TLS listener on a certificate the driver trusts
' (ExeTreiber.Zertifikat); "status_mqtt" read through the shared memory gives 1 once the link stands.
Imports Xunit

Public Class DRANETRA_94_EXE_Tests
    Private Shared Function StarteBroker(ByVal Home As String) As Process
        ExeTreiber.Zertifikat(Home)
        IO.File.WriteAllText(IO.Path.Combine(Home, "mosquitto.conf"), "user root" & vbLf & "listener 8883 127.0.0.1" & vbLf & "allow_anonymous true" & vbLf &
            "certfile " & IO.Path.Combine(Home, "c.pem") & vbLf & "keyfile " & IO.Path.Combine(Home, "k.pem") & vbLf)
        Return Process.Start(New ProcessStartInfo("mosquitto", "-c " & IO.Path.Combine(Home, "mosquitto.conf")) With {.UseShellExecute = False})
    End Function

    <Fact>
    Public Sub LiestMqttStatus()
        Dim Home As String = IO.Path.Combine(IO.Path.GetTempPath(), "DRANETRA_94_HOME")
        Using Broker As Process = StarteBroker(Home)
            Try
                Assert.True(TreiberC.Bis(Function()
                                             Try
                                                 Using c As New Net.Sockets.TcpClient("127.0.0.1", 8883)
                                                 End Using
                                                 Return True
                                             Catch ex As Net.Sockets.SocketException
                                                 Return False
                                             End Try
                                         End Function))
                ExeTreiber.KanalMitHome(7, 94, "localhost", Chr(255) & "callaro" & Chr(255), Home)
                Assert.True(TreiberC.Bis(Function()
                                             Laufzeit.Auftrag(7, 2, 6, 47, 0, 0, 1, "status_mqtt", 0)
                                             Threading.Thread.Sleep(200)
                                             Return VDF(6, 47).Wert = 1
                                         End Function))
                Laufzeit.Beenden(7)
            Finally
                Broker.Kill()
            End Try
        End Using
    End Sub

    ' The broker ends: its closed connection reads as zero bytes, and the link counts as down (status_mqtt 0), not as a timeout.
    <Fact>
    Public Sub MeldetEndeDerMqttVerbindung()
        Dim Home As String = IO.Path.Combine(IO.Path.GetTempPath(), "DRANETRA_94_HOME")
        Dim Status As Func(Of Integer) = Function()
                                             Laufzeit.Auftrag(7, 2, 6, 47, 0, 0, 1, "status_mqtt", 0)
                                             Threading.Thread.Sleep(200)
                                             Return VDF(6, 47).Wert
                                         End Function
        Using Broker As Process = StarteBroker(Home)
            Try
                ExeTreiber.KanalMitHome(7, 94, "localhost", Chr(255) & "callaro" & Chr(255), Home)
                Assert.True(TreiberC.Bis(Function() Status() = 1))
                Broker.Kill()
                Broker.WaitForExit()
                Assert.True(TreiberC.Bis(Function() Status() = 0))
                Laufzeit.Beenden(7)
            Finally
                If Not Broker.HasExited Then Broker.Kill()
            End Try
        End Using
    End Sub
End Class
