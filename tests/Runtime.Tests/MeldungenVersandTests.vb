Imports System.IO
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports Runtime.Tests.Laufzeit
Imports CALROZO.SELRETO

''' <summary>
''' Der Nachrichtenserver (SELRETO.LORBEVEXHandling) im Beispielprojekt: das Projektskript
''' Tanksimulation schickt aus Bild 60 (GR 2 PV 100 bis 113) über MSGSend eine Mail an den SMTP-Server
''' und eine SMS über das GSM-Modem, fragt das Modem ab und holt empfangene SMS; der SMS-Empfang
''' (gsm_receive.txt) setzt eine PV und antwortet. Server und Port stehen in LORBEVEX.INI: der SMTP-Server
''' auf 127.0.0.1:25 (Debians python3-aiosmtpd legt jede Mail in ein Maildir), das Modem
''' (stubs/GsmModem) auf 127.0.0.1:20121, von socat je Verbindung auf ein Pseudo-Terminal gesetzt.
''' </summary>
Public Class MeldungenVersandTests

    Private Const Befehlszeile As String = "\path=""{0}/Beispiel"" ""Beispiel"""
    Private Shared ReadOnly ModemExe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GsmModem.exe")

    Private Shared Function Offen(ByVal Port As Integer) As Boolean
        Try
            Using c As New TcpClient("127.0.0.1", Port)
                Return True
            End Using
        Catch ex As SocketException
            Return False
        End Try
    End Function

    ''' <summary>Startet den Server (Programm mit Argumenten) und wartet, bis er am Port annimmt.</summary>
    Private Shared Function Server(ByVal Port As Integer, ByVal Programm As String, ByVal Argumente As String) As Process
        Dim p As Process = Process.Start(New ProcessStartInfo(Programm, Argumente) With {.UseShellExecute = False})
        Assert.True(Warten(Function() Offen(Port), 10), Programm & " nimmt an Port " & Port & " nicht an")
        Return p
    End Function

    ''' <summary>
    ''' Im laufenden Beispiel (ordner): Bild 60 und das GSM-Modem an 127.0.0.1:20121; Test bekommt den
    ''' Ordner seines Speichers.
    ''' </summary>
    Private Shared Sub MitModem(ByVal Ordner As String, ByVal Test As Action(Of String))
        Dim speicher As String = Path.Combine(Ordner, "Modem")
        Directory.CreateDirectory(speicher)
        ProtokollTests.Bild(60, 21)
        Using socat As Process = Server(20121, "socat", "TCP-LISTEN:20121,bind=127.0.0.1,reuseaddr,fork ""EXEC:mono " & ModemExe & " " & speicher & ",pty,raw,echo=0""")
            Try
                Test(speicher)
            Finally
                socat.Kill()
            End Try
        End Using
    End Sub

    ''' <summary>Das Netz stellt dem Modem eine SMS zu.</summary>
    Private Shared Sub Zustellen(ByVal Speicher As String, ByVal Nummer As String, ByVal Text As String)
        Process.Start(New ProcessStartInfo("mono", ModemExe & " " & Speicher & " " & Nummer & " """ & Text & """") With {.UseShellExecute = False}).WaitForExit()
    End Sub

    ''' <summary>Gibt 1 in das Eingabefeld Nummer von Bild 60 ein.</summary>
    Private Shared Sub Eins(ByVal Nummer As Integer)
        StartTests.Eingeben(Feld(Of CDezimal)(Nummer), "1", "OK")
    End Sub

    ''' <summary>
    ''' PV 100 = 1: das Skript schickt die Mail, der SMTP-Server hält sie mit Empfänger, Betreff und
    ''' Text, State meldet 2 (gesendet). Ohne Server meldet State den Fehler 3 + ErrorConnect, und das
    ''' Laufzeitsystem läuft weiter.
    ''' </summary>
    <Fact>
    Public Sub Mail_SkriptSendetUeberSmtp_OhneServerMeldetStateFehler()
        Getrennt(Befehlszeile, Sub(ordner)
            Dim postfach As String = Path.Combine(ordner, "Postfach")
            ProtokollTests.Bild(60, 21)
            Using smtp As Process = Server(25, "/usr/bin/python3", "-m aiosmtpd -n -l 127.0.0.1:25 -c aiosmtpd.handlers.Mailbox " & postfach)
                Try
                    Eins(3)
                    Assert.True(Warten(Function() ModGlobal.VDF(2, 102).Wert = 2, 20), "Mail nicht gesendet, Zustand " & ModGlobal.VDF(2, 102).Wert)
                Finally
                    smtp.Kill()
                End Try
            End Using
            Dim mail As String = File.ReadAllText(Directory.GetFiles(Path.Combine(postfach, "new")).Single)
            Assert.Contains("X-RcptTo: haustechnik@example.com", mail)
            Assert.Contains("From: anlage@example.com", mail)
            Assert.Contains("Subject: Tanksimulation", mail)
            Assert.Matches("\r?\nTank x steht auf \d+\r?\n", mail)
            ' die Uhrzeit ist UTC
            Assert.Matches("Date: \w{3}, \d+ \w{3} \d{4} \d\d:\d\d:\d\d \+0000", mail)

            Dim erste As Integer = ModGlobal.VDF(2, 101).Wert
            Eins(3)
            Assert.True(Warten(Function() ModGlobal.VDF(2, 101).Wert = erste + 1 AndAlso ModGlobal.VDF(2, 102).Wert = 3 + SMTP.SMTPErrors.ErrorConnect, 20), "Zustand ohne Server: " & ModGlobal.VDF(2, 102).Wert)
            Assert.False(ModGlobal.fr.IsDisposed)
        End Sub)
    End Sub

    ''' <summary>
    ''' PV 103 = 1: die SMS geht mit AT+CMGF=1, AT+CMGS und ihrem Text an das Modem, State meldet 2. Die
    ''' Abfrage (PV 106) liest Empfang (AT+CSQ) und Guthaben (AT+CUSD, 10,00 EUR weniger die SMS); die
    ''' zweite Abfrage zeigt das Guthaben, das die erste beim Netz bestellt hat. Eine SMS, die das Netz
    ''' zustellt, holt das Skript (PV 111) ab und löscht sie im Modem.
    ''' </summary>
    <Fact>
    Public Sub Sms_SkriptSendetUeberModem_FragtAbUndHoltEmpfangeneAb()
        Getrennt(Befehlszeile, Sub(ordner) MitModem(ordner, Sub(speicher)
            Eins(7)
            Assert.True(Warten(Function() ModGlobal.VDF(2, 105).Wert = 2, 20), "SMS nicht gesendet, Zustand " & ModGlobal.VDF(2, 105).Wert)
            Dim befehle As String() = File.ReadAllLines(Path.Combine(speicher, "AT.log"))
            Assert.Contains("AT+CMGF=1", befehle)
            Dim sms As Integer = Array.IndexOf(befehle, "AT+CMGS=""+491701234567""")
            Assert.Matches("^> Tank x steht auf \d+$", befehle(sms + 1))
            Assert.Matches("^\+491701234567" & vbTab & "Tank x steht auf \d+$", File.ReadAllLines(Path.Combine(speicher, "Gesendet.txt")).Single)

            Eins(11)
            Assert.True(Warten(Function() ModGlobal.VDF(2, 107).Wert = 20, 20), "Empfang " & ModGlobal.VDF(2, 107).Wert)
            Assert.Equal(0S, ModGlobal.VDF(2, 109).Wert)
            Assert.True(Warten(Function() File.ReadAllLines(Path.Combine(speicher, "AT.log")).Contains("AT+CUSD=1,""*100#"""), 10), "Guthaben nicht abgefragt")
            Threading.Thread.Sleep(2000)
            Eins(11)
            Assert.True(Warten(Function() ModGlobal.VDF(2, 108).Wert = 991, 20), "Guthaben " & ModGlobal.VDF(2, 108).Wert)

            Zustellen(speicher, "+491709876543", "Hallo Anlage")
            Eins(16)
            Assert.True(Warten(Function() ModGlobal.VDF(2, 112).Wert = 1, 20), "SMS nicht abgeholt: " & ModGlobal.VDF(2, 112).Wert)
            Assert.Contains("AT+CMGD=1,4", File.ReadAllLines(Path.Combine(speicher, "AT.log")))
            Assert.All(File.ReadAllLines(Path.Combine(speicher, "SMS.txt")), Sub(z) Assert.Equal("", z))
        End Sub))
    End Sub

    ''' <summary>
    ''' Eine ältere LORBEVEX.INI ohne die letzten Optionen (Guthabenprüfung, SSL): die SMS geht
    ''' trotzdem über das Modem.
    ''' </summary>
    <Fact>
    Public Sub Sms_AeltereLorbevexIniOhneLetzteOptionen()
        Getrennt(Befehlszeile, Sub(ordner) MitModem(ordner, Sub(speicher)
            Eins(7)
            Assert.True(Warten(Function() ModGlobal.VDF(2, 105).Wert = 2, 20), "SMS nicht gesendet, Zustand " & ModGlobal.VDF(2, 105).Wert)
        End Sub), Vorbereiten:=Sub(ordner)
            Dim ini As String = Path.Combine(ordner, "Beispiel", "LORBEVEX.INI")
            Dim zeilen As String() = File.ReadAllLines(ini)
            File.WriteAllLines(ini, zeilen.Take(zeilen.Length - 2))
        End Sub)
    End Sub

    ''' <summary>
    ''' PV 113 = 1 schaltet den SMS-Empfang ein: die SMS "Licht an" von +491701234567 setzt nach
    ''' gsm_receive.txt GR 2 PV 110 = 1, wird im Modem gelöscht, und die Rückmeldung geht an den Absender.
    ''' </summary>
    <Fact>
    Public Sub SmsEmpfang_SetztPvUndSchicktRueckmeldung()
        Getrennt(Befehlszeile, Sub(ordner) MitModem(ordner, Sub(speicher)
            Zustellen(speicher, "+491701234567", "Licht an")
            Eins(19)
            Assert.True(Warten(Function() ModGlobal.VDF(2, 110).Wert = 1, 40), "SMS schaltet das Licht nicht ein")
            Assert.True(Warten(Function() File.Exists(Path.Combine(speicher, "Gesendet.txt")), 20), "keine Rückmeldung")
            Assert.Matches("^\+491701234567" & vbTab & "<.+> licht ist an$", File.ReadAllLines(Path.Combine(speicher, "Gesendet.txt")).Single)
            Assert.Contains("AT+CMGD=1", File.ReadAllLines(Path.Combine(speicher, "AT.log")))
        End Sub))
    End Sub

End Class
