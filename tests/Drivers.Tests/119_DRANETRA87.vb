' 119_DRANETRA87 (SNMP client): Debian's snmpd on a loopback port is the agent; the driver speaks
' through the SnmpSharpNet stand-in (stubs/SnmpSharpNet), or, with useplainvb in its INI file, codes a V1 get itself.

Imports Xunit
Imports CALROZO.ModGlobal

Public Class DRANETRA_87_Tests
    <Fact>
    Public Sub LiestUndSetztObjekteImAgenten()
        Dim Port As Integer
        Using u As New Net.Sockets.UdpClient(New Net.IPEndPoint(Net.IPAddress.Loopback, 0))
            Port = CType(u.Client.LocalEndPoint, Net.IPEndPoint).Port
        End Using
        Dim Dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "snmpd" & Port)
        IO.Directory.CreateDirectory(Dir)
        IO.File.WriteAllText(IO.Path.Combine(Dir, "snmpd.conf"), "rwcommunity public 127.0.0.1" & vbLf & "sysServices 72" & vbLf & "sysLocation 21.37" & vbLf & "override .1.3.6.1.4.1.8072.9999.1.0 integer -5" & vbLf)
        Dim i As New ProcessStartInfo("/usr/sbin/snmpd", "-f -Lf /dev/null -C -c " & IO.Path.Combine(Dir, "snmpd.conf") & " udp:127.0.0.1:" & Port) With {.UseShellExecute = False}
        i.EnvironmentVariables("SNMP_PERSISTENT_DIR") = Dir
        Using a As Process = Process.Start(i)
            Try
                ' The agent is ready once it holds its port; on a busy machine that takes more than a second.
                Assert.True(TreiberC.Bis(Function()
                                             Try
                                                 Using u As New Net.Sockets.UdpClient(New Net.IPEndPoint(Net.IPAddress.Loopback, Port))
                                                 End Using
                                                 Return False
                                             Catch ex As Net.Sockets.SocketException
                                                 Return True
                                             End Try
                                         End Function))
                ' Station 3 takes its address and user from the driver's INI file, its items in the form key=value.
                IO.File.WriteAllText(Laufzeit.Ordner & "Dranetra_snmp.ini", "3=adr=127.0.0.1:" & Port & ";user=none;auth=md5;authpw=geheim;priv=des;privpw=geheim // Agent" & vbLf)
                Laufzeit.Kanal(0, 87, "127.0.0.1:" & Port, "public")
                Laufzeit.Auftrag(0, 2, 6, 33, 0, 0, 1, "1.3.6.1.2.1.1.7.0", 3)
                Assert.Equal(72, Laufzeit.Warte(6, 33, 72))
                Laufzeit.Auftrag(0, 2, 6, 20, 0, 0, 1, "1.3.6.1.2.1.1.7.0", 0)
                Assert.Equal(72, Laufzeit.Warte(6, 20, 72))
                Laufzeit.Auftrag(0, 3, 6, 21, 0, 0, 1, "1.3.6.1.2.1.1.4.0", 0, 815)
                Laufzeit.Auftrag(0, 2, 6, 21, 0, 0, 1, "1.3.6.1.2.1.1.4.0", 0)
                Assert.Equal(815, Laufzeit.Warte(6, 21, 815))
                ' A float variable takes the agent's decimal fraction: the low word of 21.37 as a Single.
                VDF(6, 32).VariablenTyp = 5
                Dim Wort As Short = BitConverter.ToInt16(BitConverter.GetBytes(21.37F), 0)
                Laufzeit.Auftrag(0, 2, 6, 32, 0, 0, 1, "1.3.6.1.2.1.1.6.0", 0)
                Assert.Equal(Wort, Laufzeit.Warte(6, 32, Wort))
                ' An object the agent lacks (noSuchName) is a failed job, which the runtime counts.
                Dim Schlecht As Integer = Kanal_Info(0).SchlechteAufträge
                Laufzeit.Auftrag(0, 2, 6, 22, 0, 0, 1, "1.3.6.1.2.1.1.99.0", 0)
                Assert.True(TreiberC.Bis(Function() Kanal_Info(0).SchlechteAufträge > Schlecht))
                Laufzeit.Beenden(0)
                ' The driver's own V1 get (useplainvb): a negative INTEGER stays negative.
                IO.File.WriteAllText(Laufzeit.Ordner & "Dranetra_snmp.ini", "useplainvb" & vbLf)
                Laufzeit.Kanal(0, 87, "127.0.0.1:" & Port, "public")
                Laufzeit.Auftrag(0, 2, 6, 37, 0, 0, 1, "1.3.6.1.4.1.8072.9999.1.0", 0)
                Assert.Equal(-5, Laufzeit.Warte(6, 37, -5))
                Laufzeit.Beenden(0)
            Finally
                IO.File.Delete(Laufzeit.Ordner & "Dranetra_snmp.ini")
                a.Kill()
                a.WaitForExit()
                IO.Directory.Delete(Dir, True)
            End Try
        End Using
    End Sub
End Class
