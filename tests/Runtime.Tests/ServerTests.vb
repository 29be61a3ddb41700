Imports System.IO
Imports System.Net.Sockets
Imports System.Threading
Imports Runtime.Tests.Laufzeit
Imports Treiber = Drivers.Tests.Laufzeit

''' <summary>
''' Die Server des Laufzeitsystems auf dem Beispiel "Server" (Server.prj schaltet sie ein, Main2 startet
''' sie über Server_On_Off): die Clients lesen GR 7 PV 200 (1234) und schreiben in GR 7 PV 201 bis 205.
''' Die Treiber-Clients laufen auf freien Kanälen desselben Laufzeitsystems (initKanäle, CCallBack).
''' Bis das Systemfeld WhitelistUpdate Whitelist.CFG liest, weisen die Server jeden Client ab; die
''' Whitelist kennt nur 127.0.0.1, ein Client von 127.0.0.2 wird abgewiesen.
''' </summary>
Public Class ServerTests

    Private Const Befehlszeile As String = "\path=""{0}/Server"" ""Server"""
    Private Shared ReadOnly Ansi As Text.Encoding = Text.Encoding.GetEncoding(1252)

    ''' <summary>Klickt das Systemfeld WhitelistUpdate des Startbildes.</summary>
    Private Shared Sub WhitelistNeuLesen()
        ImFenster(Function()
                      Dim feld As Systemfeld = ModGlobal.fr.Controls.OfType(Of Systemfeld).First(Function(f) f.Mode = Systemfeld_Modus.WhitelistUpdate)
                      GetType(Systemfeld).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(feld, New Object() {EventArgs.Empty})
                      Return True
                  End Function)
    End Sub

    ''' <summary>Trägt 127.0.0.3 mit MAC-Adresse in Whitelist.CFG ein: deren Prüfung (SendARP aus iphlpapi.dll) wirft hier.</summary>
    Private Shared Sub MacEintragen(ByVal ordner As String)
        Dim whitelist As String = Path.Combine(ordner, "Server", "Whitelist.CFG")
        File.WriteAllText(whitelist, File.ReadAllText(whitelist).Replace("</WHITELIST>", "<Client Name=""Mac"" IP4=""127.0.0.3"" Enabled=""True"" AccessLevel=""WWWWWWWWWW"" MAC_Adresse=""AB1"" /></WHITELIST>"))
    End Sub

    ''' <summary>
    ''' Liest die VisAMVOK.ini des Projekts mit einem Schreibschutz (Schluessel=1) neu, als andere Datei:
    ''' LeseINIWert liest dieselbe Datei nur einmal.
    ''' </summary>
    Private Shared Sub Schreibschutz(ByVal ordner As String, ByVal Schluessel As String)
        Dim ini As String = Path.Combine(ordner, "Server", "VisAMVOK.ini")
        File.WriteAllText(ini & ".neu", File.ReadAllText(ini).Replace(Schluessel & "=0", Schluessel & "=1"))
        [Global].LeseVisAMVOKIni_Projekt(ini & ".neu")
    End Sub

    ''' <summary>Sendet die Teile nacheinander an den Port und gibt alles Empfangene; "" wenn der Server schließt, ohne zu antworten.</summary>
    Private Shared Function Senden(ByVal Port As Integer, ByVal Absender As String, ParamArray Teile As Byte()()) As Byte()
        Dim antwort As New List(Of Byte)
        Using c As New TcpClient(New Net.IPEndPoint(Net.IPAddress.Parse(Absender), 0))
            c.Connect("127.0.0.1", Port)
            ' Die Antwort endet mit "Z"; einen abgewiesenen Client schließt der Server sofort
            c.ReceiveTimeout = 15000
            Try
                For Each teil As Byte() In Teile
                    Thread.Sleep(300)
                    c.GetStream.Write(teil, 0, teil.Length)
                Next
                Dim b(4095) As Byte
                Do
                    Dim n As Integer = c.GetStream.Read(b, 0, b.Length)
                    If n = 0 Then Exit Do
                    antwort.AddRange(b.Take(n))
                Loop Until Ansi.GetString(antwort.ToArray).EndsWith("Z")
            Catch ex As IOException
            End Try
        End Using
        Return antwort.ToArray
    End Function

    ''' <summary>Ein Werkzeug des Pakets snmp; gibt Ausgabe und Fehlerausgabe.</summary>
    Private Shared Function Snmp(ByVal Programm As String, ByVal Argumente As String) As String
        Using p As Process = Process.Start(New ProcessStartInfo(Programm, "-v 2c -c public -t 10 -r 0 " & Argumente) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            Dim aus As String = p.StandardOutput.ReadToEnd & p.StandardError.ReadToEnd
            p.WaitForExit()
            Return aus.Trim
        End Using
    End Function

    ''' <summary>Ein Browser: WebSocket (RFC 6455) zum Web-Server des Projekts; die Texte xor-verschlüsselt wie im Skript der Webseiten.</summary>
    Private Class Browser
        Implements IDisposable
        Private ReadOnly c As TcpClient
        Public Schluessel As String = "<INITIAL-KEY>"
        Public ReadOnly Handshake As String = ""

        Public Sub New(ByVal Absender As String)
            c = New TcpClient(New Net.IPEndPoint(Net.IPAddress.Parse(Absender), 0))
            c.Connect("127.0.0.1", 20180)
            ' Antworten kommen aus dem Takt des Servers, unter Last auch später; einen abgewiesenen Client schließt er sofort
            c.ReceiveTimeout = 15000
            Dim kopf() As Byte = Text.Encoding.ASCII.GetBytes("GET /chat HTTP/1.1" & vbCrLf & "Host: 127.0.0.1:20180" & vbCrLf & "Upgrade: websocket" & vbCrLf &
                "Connection: Upgrade" & vbCrLf & "Sec-WebSocket-Key: dGhlIHNhbXBsZSBub25jZQ==" & vbCrLf & "Sec-WebSocket-Version: 13" & vbCrLf & vbCrLf)
            c.GetStream.Write(kopf, 0, kopf.Length)
            Dim b(1023) As Byte
            Try
                Handshake = Text.Encoding.ASCII.GetString(b, 0, c.GetStream.Read(b, 0, b.Length))
            Catch ex As IOException
            End Try
        End Sub

        Private Function Verschluesseln(ByVal Nachricht As String) As String
            Return New String(Nachricht.Select(Function(z, i) ChrW(AscW(z) Xor AscW(Schluessel(i Mod Schluessel.Length)))).ToArray)
        End Function

        Public Sub Senden(ByVal Nachricht As String)
            Dim d() As Byte = Text.Encoding.UTF8.GetBytes(Verschluesseln(Nachricht))
            Dim rahmen As New List(Of Byte) From {&H81, CByte(&H80 Or d.Length), 1, 2, 3, 4}
            rahmen.AddRange(d.Select(Function(x, i) CByte(x Xor (1 + i Mod 4))))
            c.GetStream.Write(rahmen.ToArray, 0, rahmen.Count)
        End Sub

        Public Function Empfangen() As String
            Dim kopf() As Byte = Lesen(2)
            Dim n As Integer = kopf(1)
            If n = 126 Then
                Dim laenge() As Byte = Lesen(2)
                n = laenge(0) * 256 + laenge(1)
            End If
            Return Verschluesseln(Text.Encoding.UTF8.GetString(Lesen(n)))
        End Function

        Private Function Lesen(ByVal n As Integer) As Byte()
            Dim b(n - 1) As Byte, gelesen As Integer
            Do While gelesen < n
                gelesen += c.GetStream.Read(b, gelesen, n - gelesen)
            Loop
            Return b
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            c.Close()
        End Sub
    End Class

    <Fact>
    Public Sub TcpIpServer_Whitelist_Version_Treiber127LiestUndSchreibt()
        Getrennt(Befehlszeile, Sub(ordner)
            Assert.Equal(1, ModGlobal.GetServerRunning(1))
            Dim version As Version = GetType(ModGlobal).Assembly.GetName.Version
            Dim frage As Byte()() = {Ansi.GetBytes("!V126Z"), Ansi.GetBytes("?VZ")}
            Assert.Empty(Senden(20100, "127.0.0.1", frage))
            MacEintragen(ordner)
            WhitelistNeuLesen()
            Assert.Equal("§V" & (version.Major * 100 + version.Minor * 10 + version.Revision) & "Z", Ansi.GetString(Senden(20100, "127.0.0.1", frage)))
            Assert.Empty(Senden(20100, "127.0.0.2", frage))
            ' Scheitert die Prüfung eines Clients, wird nur er abgewiesen
            Assert.Empty(Senden(20100, "127.0.0.3", frage))
            ' Ein Array-Auftrag liest ab dem Index der Anfrage: GR 7 PV 230 hält 10, 11, 12, 13, ab Index 2 zwei Werte
            ModGlobal.ht_ARRAY("007230") = New ModGlobal.ht_ARRAY_Content_Structure With {.GR = 7, .PV = 230, .INT_ARRAY = {10, 11, 12, 13}}
            Assert.Equal("§7/230/0/32#A12;13;Z", Ansi.GetString(Senden(20100, "127.0.0.1", Ansi.GetBytes("?A7/230/2/32§7/230/0/32"))))

            ' Treiber 127 (Kanal 9, Gegenstelle 127.0.0.1:20100): GR 7 PV 200 nach PV 210, 77 nach PV 201
            Treiber.Kanal(8, 0, "127.0.0.1", "20100")
            Treiber.Auftrag(8, 2, 7, 210, 7, 200, 1, "", 1)
            Assert.Equal(1234, Treiber.Warte(7, 210, 1234))
            Treiber.Auftrag(8, 3, 7, 220, 7, 201, 1, "", 1, 77)
            Assert.True(Warten(Function() ModGlobal.VDF(7, 201).Wert = 77, 5), "Schreiben über den TCP/IP-Server kommt nicht an")
            Treiber.Beenden(8)

            ' Ein Ereignis des Treibers: die Werte eines Satzes außerhalb der VDF und eines Array-Satzes
            ' ohne Tabelle (mit Offset-Wort) werden übersprungen, der letzte Satz schreibt 42 nach GR 7 PV 211
            ModGlobal.VDF(7, 212).VariablenTyp = 8
            Dim saetze As Short() = {15, 300, 1, 1, 99, 7, 212, 2, 0, 5, 6, 7, 211, 1, 42}
            Call New CCallBack().DRANETRA_Ereignis(8, saetze)
            Assert.Equal(42S, ModGlobal.VDF(7, 211).Wert)
        End Sub)
    End Sub

    <Fact>
    Public Sub IsoTcpServer_Treiber145LiestUndSchreibt_S7IsoReadonly()
        Getrennt(Befehlszeile, Sub(ordner)
            MacEintragen(ordner)
            WhitelistNeuLesen()
            ' Scheitert die Prüfung eines Clients, wird nur er abgewiesen
            Assert.Empty(Senden(102, "127.0.0.3"))
            ' Treiber 145 (S7, Port 102): DB 7 Byte 400 ist GR 7 PV 200, Byte 404 ist PV 202
            Treiber.Kanal(1, 65, "127.0.0.1")
            Treiber.Auftrag(1, 2, 7, 211, 7, 400, 1, "", 0)
            Assert.Equal(1234, Treiber.Warte(7, 211, 1234))
            Treiber.Auftrag(1, 3, 7, 221, 7, 404, 1, "", 0, 55)
            Assert.True(Warten(Function() ModGlobal.VDF(7, 202).Wert = 55, 5), "Schreiben über den ISO-TCP-Server kommt nicht an")

            Schreibschutz(ordner, "S7ISO_READONLY")
            Treiber.Auftrag(1, 3, 7, 221, 7, 404, 1, "", 0, 66)
            Thread.Sleep(1000)
            Treiber.Auftrag(1, 2, 7, 213, 7, 404, 1, "", 0)
            Assert.Equal(55, Treiber.Warte(7, 213, 55))
            Assert.Equal(55S, ModGlobal.VDF(7, 202).Wert)
            Treiber.Beenden(1)
        End Sub)
    End Sub

    <Fact>
    Public Sub ModbusTcpServer_Treiber167LiestUndSchreibt_ModbusReadonly_Aus()
        Getrennt(Befehlszeile, Sub(ordner)
            MacEintragen(ordner)
            WhitelistNeuLesen()
            ' Einen Client, den die Whitelist nicht kennt oder dessen Prüfung scheitert, schließt der Server sofort
            For Each absender As String In {"127.0.0.2", "127.0.0.3"}
                Using fremd As New TcpClient(New Net.IPEndPoint(Net.IPAddress.Parse(absender), 0))
                    fremd.Connect("127.0.0.1", 502)
                    fremd.ReceiveTimeout = 15000
                    Assert.Equal(0, fremd.GetStream.Read(New Byte(11) {}, 0, 12))
                End Using
            Next
            ' Treiber 167 (Port 502): Holding-Register GR * 256 + PV
            Treiber.Kanal(2, 41, "127.0.0.1", "502")
            Treiber.Auftrag(2, 2, 7, 212, 6, 7 * 256 + 200, 1, "", 0)
            Assert.Equal(1234, Treiber.Warte(7, 212, 1234))
            ' Ein Wort in Datenbereich 22 schreibt der Treiber mit Funktion 6: das ganze Wort, beide Bytes
            Treiber.Auftrag(2, 3, 7, 222, 22, 7 * 256 + 203, 1, "", 0, 300)
            Assert.True(Warten(Function() ModGlobal.VDF(7, 203).Wert = 300, 5), "Funktion 6 schreibt " & ModGlobal.VDF(7, 203).Wert & " statt 300")
            Treiber.Auftrag(2, 3, 7, 222, 6, 7 * 256 + 203, 1, "", 0, 88)
            Assert.True(Warten(Function() ModGlobal.VDF(7, 203).Wert = 88, 5), "Schreiben über den Modbus-Server kommt nicht an")

            Schreibschutz(ordner, "MODBUS_READONLY")
            Treiber.Auftrag(2, 3, 7, 222, 6, 7 * 256 + 203, 1, "", 0, 99)
            Thread.Sleep(1000)
            Treiber.Auftrag(2, 2, 7, 214, 6, 7 * 256 + 203, 1, "", 0)
            Assert.Equal(88, Treiber.Warte(7, 214, 88))
            Treiber.Beenden(2)

            ModGlobal.Server_On_Off(ModGlobal.Server_Features.MODBUS_TCP, False)
            Assert.Equal(0, ModGlobal.GetServerRunning(3))
            Assert.Throws(Of SocketException)(Sub() Senden(502, "127.0.0.1"))

            ' Dispose gibt den Port frei wie StopServer
            Dim server As New c_MODBUS_TCP_Server
            Assert.True(Warten(Function()
                                   Try
                                       Using c As New TcpClient("127.0.0.1", 502)
                                       End Using
                                       Return True
                                   Catch ex As SocketException
                                       Return False
                                   End Try
                               End Function, 5), "Der Modbus-Server hört nicht")
            server.Dispose()
            Assert.Throws(Of SocketException)(Sub() Senden(502, "127.0.0.1"))
        End Sub)
    End Sub

    <Fact>
    Public Sub SnmpServer_GetSet_NurLesbarUndFremderClient_TrapEmpfaenger()
        Getrennt(Befehlszeile, Sub(ordner)
            ' Der Agent startet in einem Thread des Servers
            Assert.True(Warten(Function() Snmp("snmpget", "-Oqv 127.0.0.1:20161 1.3.6.1.4.1.4711.7.200") = "1234", 10), "snmpget liest GR 7 PV 200 nicht")
            Snmp("snmpset", "127.0.0.1:20161 1.3.6.1.4.1.4711.7.204 i 99")
            Assert.True(Warten(Function() ModGlobal.VDF(7, 204).Wert = 99, 5), "snmpset kommt nicht in die VDF")
            Assert.Contains("notWritable", Snmp("snmpset", "127.0.0.1:20161 1.3.6.1.4.1.4711.7.200 i 5"))
            Assert.Equal(1234S, ModGlobal.VDF(7, 200).Wert)
            ' SNMP_WhiteList.CSV kennt nur 127.0.0.1
            Assert.Contains("authorizationError", Snmp("snmpget", "--clientaddr=127.0.0.2 127.0.0.1:20161 1.3.6.1.4.1.4711.7.200"))

            ' Trap an den Port des Projekts (Byte 635); die Skripte lesen ihn
            Snmp("snmptrap", "127.0.0.1:20162 """" 1.3.6.1.4.1.4711.0.1 1.3.6.1.4.1.4711.7.200 i 42")
            Assert.True(Warten(Function() ModGlobal.cScriptCALROZO.SNMP_Get_Trap_Count() = 1, 5), "Trap kommt nicht an")
            Assert.StartsWith("127.0.0.1;30-", ModGlobal.cScriptCALROZO.SNMP_Get_Trap_Messages()(0))
            Assert.Equal(1, ModGlobal.SNMP_Trap_Server.GetSumTraps)

            ' Ein Get an eine Agenten-Adresse mit Port: die Antwort (1234 aus GR 7 PV 200) kommt nach GR 7 PV 210
            Dim pv As ModGlobal.PV_Struct = ModGlobal.VDF(7, 210)
            pv.GlobalName = "1.3.6.1.4.1.4711.7.200"
            ModGlobal.SNMP_Server.snmp_Get(New c_SNMP_Server.GETSET_Security_struct With {.Adresse = "127.0.0.1:20161", .Username = ""}, pv)
            Assert.True(Warten(Function() ModGlobal.VDF(7, 210).Wert = 1234, 5), "Die Antwort des Get kommt nicht in die PV")
        End Sub)
    End Sub

    <Fact>
    Public Sub WebRemote_HttpSeiteUndWebSocket_LiestSchreibt_WebremoteReadonly_Whitelist()
        Getrennt(Befehlszeile, Sub(ordner)
            Assert.Equal(1, ModGlobal.GetServerRunning(4))
            Using w As New Net.WebClient
                Assert.Contains("CALROZO Server-Beispiel", w.DownloadString("http://127.0.0.1:20181/"))
            End Using
            Using b As New Browser("127.0.0.1")
                Assert.Equal("", b.Handshake)
            End Using
            WhitelistNeuLesen()
            Using b As New Browser("127.0.0.2")
                Assert.Equal("", b.Handshake)
            End Using

            ' ein Client, der (noch) nichts sendet, sperrt die anderen nicht aus
            Dim still As New TcpClient("127.0.0.1", 20180)
            Using b As New Browser("127.0.0.1")
                Assert.StartsWith("HTTP/1.1 101", b.Handshake)
                still.Close()
                ' jede Zeile der Antwort endet mit CRLF, wie ein Browser es verlangt
                Assert.DoesNotMatch("[^\r]\n", b.Handshake)
                Assert.EndsWith(vbCrLf & vbCrLf, b.Handshake)
                ' vor der Anmeldung schreibt SETPV nichts
                b.Senden("SETPV$7/205/0/16/0/FPmitVZ=77")
                b.Senden("LOGIN$admin$<DEFAULT-PASSWORD>")
                Dim sitzung As String = b.Empfangen()
                Assert.StartsWith("LOGIN_OK$", sitzung)
                Assert.NotEqual(77S, ModGlobal.VDF(7, 205).Wert)
                b.Senden("SESSIONID$" & sitzung.Split("$"c)(1))
                ' Der neue Schlüssel ist alles nach dem ersten "$" (er kann selbst "$" enthalten, wie im Skript der Webseiten)
                Dim verifiziert As String = b.Empfangen()
                b.Schluessel = verifiziert.Substring(verifiziert.IndexOf("$"c) + 1)
                b.Senden("REGPV$1$7/200/0/16/0")
                b.Senden("BEGINUPDATE")
                Assert.StartsWith("UPDATEPV$1$$7/200/0/16/0=1234", b.Empfangen())
                b.Senden("SETPV$7/205/0/16/0/FPmitVZ=321")
                Assert.True(Warten(Function() ModGlobal.VDF(7, 205).Wert = 321, 5), "SETPV kommt nicht in die VDF")
                ' eine Adresse aus vier Teilen, ohne Array-Index; jeder Wert einmal
                b.Senden("REGPV$3$7/200/0/16")
                Assert.Equal("UPDATEPV$3$$7/200/0/16/0=1234", b.Empfangen())
                ' nach LOGOUT schreibt SETPV nichts, bis die Verbindung sich wieder anmeldet
                b.Senden("LOGOUT$" & sitzung.Split("$"c)(1))
                Assert.Equal("LOGOUT_OK", b.Empfangen())
                b.Senden("SETPV$7/205/0/16/0/FPmitVZ=55")
                b.Senden("LOGIN$admin$<DEFAULT-PASSWORD>")
                sitzung = b.Empfangen()
                Assert.Equal(321S, ModGlobal.VDF(7, 205).Wert)
                b.Senden("SESSIONID$" & sitzung.Split("$"c)(1))
                verifiziert = b.Empfangen()
                b.Schluessel = verifiziert.Substring(verifiziert.IndexOf("$"c) + 1)

                Schreibschutz(ordner, "WEBREMOTE_READONLY")
                b.Senden("SETPV$7/205/0/16/0/FPmitVZ=9")
                b.Senden("REGPV$2$7/205/0/16/0")
                Assert.StartsWith("UPDATEPV$2$$7/205/0/16/0=321", b.Empfangen())
            End Using
        End Sub)
    End Sub

End Class
