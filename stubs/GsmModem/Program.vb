' Stand-in for the GSM modem of the runtime's message server (087 SELRETO/LORBEVEXHandling; a modem and
' its mobile network are not to be had here). The runtime reaches the modem over TCP, through the
' serial-to-LAN converter in front of its serial line; here socat is that converter: it puts the modem on
' a pseudo-terminal and joins that to the port of the runtime's LORBEVEX.INI, one modem a connection:
'   socat TCP-LISTEN:20121,bind=127.0.0.1,reuseaddr,fork EXEC:"mono GsmModem.exe <folder>",pty,raw,echo=0
' The modem answers on the terminal the AT commands that the runtime sends (echo, ATZ, ATE, ATH,
' AT+CPIN?, AT+CMGF, AT+CSMP, AT+CMGS in text mode, AT+CMGL, AT+CMGD, AT+CSQ, AT+CUSD). The folder holds
' what outlasts a connection: SMS.txt, the SIM's message store (a line a message: status, number, time
' stamp, text, tab-separated; the line number is the index, a deleted message leaves its line empty),
' Gesendet.txt, each SMS that the network took (number, text), Guthaben.txt, the prepaid credit that
' the network reports to a USSD query and charges for each SMS, and AT.log, each command line and SMS
' text that the modem got.
' "mono GsmModem.exe <folder> <number> <text>" is the network: it delivers an SMS into the store.
Imports System.Globalization
Imports System.IO
Imports System.Text

Module Program

    Private ReadOnly Deutsch As New CultureInfo("de-DE")
    Private Const PreisSMS As Decimal = 0.09D
    Private Ordner As String
    Private Aus As Stream
    Private Echo As Boolean = True
    Private Textmodus As Boolean = False

    Sub Main(ByVal args As String())
        Ordner = args(0)
        If args.Length > 2 Then
            Zustellen(args(1), args(2))
            Return
        End If
        Dim ein As Stream = Console.OpenStandardInput()
        Aus = Console.OpenStandardOutput()
        Dim zeile As New StringBuilder
        Dim ziel As String = Nothing
        Do
            Dim b As Integer = ein.ReadByte()
            If b < 0 Then Exit Do
            If ziel IsNot Nothing Then
                ' Text der SMS bis Ctrl-Z, ESC bricht ab
                Select Case b
                    Case 26
                        Protokoll("> " & zeile.ToString)
                        Schreiben(vbCrLf & "+CMGS: " & Senden(ziel, zeile.ToString) & vbCrLf & vbCrLf & "OK" & vbCrLf)
                        ziel = Nothing
                        zeile.Clear()
                    Case 27
                        ziel = Nothing
                        zeile.Clear()
                        Schreiben(vbCrLf & "OK" & vbCrLf)
                    Case 13
                        If zeile.Length > 0 Then zeile.Append(vbLf)
                        Schreiben(vbCrLf & "> ")
                    Case 10
                    Case Else
                        zeile.Append(ChrW(b))
                        If Echo Then Schreiben(ChrW(b))
                End Select
            ElseIf b = 13 Then
                Dim befehl As String = zeile.ToString.Trim
                zeile.Clear()
                If befehl <> "" Then
                    Protokoll(befehl)
                    Dim antwort As String = Ausfuehren(befehl, ziel)
                    Schreiben(If(Echo, befehl & vbCr, "") & antwort)
                End If
            ElseIf b <> 10 Then
                zeile.Append(ChrW(b))
            End If
        Loop
    End Sub

    ''' <summary>Die Antwort auf eine Befehlszeile; AT+CMGS setzt Ziel, dann folgt der Text der SMS.</summary>
    Private Function Ausfuehren(ByVal Befehl As String, ByRef Ziel As String) As String
        Const OK As String = vbCrLf & "OK" & vbCrLf
        If Not Befehl.StartsWith("AT", StringComparison.OrdinalIgnoreCase) Then Return vbCrLf & "ERROR" & vbCrLf
        Dim rest As String = Befehl.Substring(2).Trim
        Dim name As String = rest.ToUpperInvariant
        Dim wert As String = ""
        If rest.Contains("=") Then
            name = rest.Substring(0, rest.IndexOf("="c)).ToUpperInvariant
            wert = rest.Substring(rest.IndexOf("="c) + 1).Trim
        End If
        Select Case name
            Case "", "H", "&F"
                Return OK
            Case "Z"
                Echo = True
                Textmodus = False
                Return OK
            Case "E0", "E1"
                Echo = name = "E1"
                Return OK
            Case "+CPIN?"
                Return vbCrLf & "+CPIN: READY" & vbCrLf & OK
            Case "+CMGF"
                If wert <> "0" AndAlso wert <> "1" Then Exit Select
                Textmodus = wert = "1"
                Return OK
            Case "+CMGF?"
                Return vbCrLf & "+CMGF: " & If(Textmodus, "1", "0") & vbCrLf & OK
            Case "+CSMP"
                Return OK
            Case "+CSQ"
                ' Empfangsstärke 20 (-73 dBm), Bitfehlerrate unbekannt
                Return vbCrLf & "+CSQ: 20,99" & vbCrLf & OK
            Case "+CMGS"
                If Not Textmodus Then Return vbCrLf & "+CMS ERROR: 302" & vbCrLf
                Ziel = wert.Trim(""""c)
                Return vbCrLf & "> "
            Case "+CMGL"
                If Not Textmodus Then Return vbCrLf & "+CMS ERROR: 302" & vbCrLf
                Return Auflisten(wert.Trim(""""c).ToUpperInvariant) & OK
            Case "+CMGD"
                Dim teile As String() = wert.Split(","c)
                Dim index As Integer
                If Not Integer.TryParse(teile(0), index) Then Exit Select
                Loeschen(index, If(teile.Length > 1, Val(teile(1)), 0))
                Return OK
            Case "+CUSD"
                ' Dienst des Netzes: das Guthaben der Karte
                If wert.StartsWith("2") Then Return OK
                Return OK & vbCrLf & "+CUSD: 0,""Guthaben: " & Guthaben().ToString("0.00", Deutsch) & " EUR"",15" & vbCrLf
        End Select
        Return vbCrLf & "ERROR" & vbCrLf
    End Function

    ''' <summary>AT+CMGL: die Nachrichten des Speichers mit dem Status (ALL = alle); gelesene werden REC READ.</summary>
    Private Function Auflisten(ByVal Status As String) As String
        Dim liste As New StringBuilder
        Dim speicher As String() = Nachrichten()
        For i As Integer = 0 To speicher.Length - 1
            Dim teile As String() = speicher(i).Split(ControlChars.Tab)
            If teile.Length < 4 OrElse (Status <> "ALL" AndAlso teile(0) <> Status) Then Continue For
            liste.Append(vbCrLf & "+CMGL: " & (i + 1) & ",""" & teile(0) & """,""" & teile(1) & """,,""" & teile(2) & """" & vbCrLf & teile(3))
            If teile(0) = "REC UNREAD" Then speicher(i) = "REC READ" & speicher(i).Substring(teile(0).Length)
        Next
        Speichern(speicher)
        If liste.Length > 0 Then liste.Append(vbCrLf)
        Return liste.ToString
    End Function

    ''' <summary>AT+CMGD: Flag 0 die Nachricht Index, 1 bis 3 alle gelesenen, 4 alle.</summary>
    Private Sub Loeschen(ByVal Index As Integer, ByVal Flag As Integer)
        Dim speicher As String() = Nachrichten()
        For i As Integer = 0 To speicher.Length - 1
            If (Flag = 0 AndAlso i + 1 = Index) OrElse Flag = 4 OrElse (Flag > 0 AndAlso speicher(i).StartsWith("REC READ")) Then speicher(i) = ""
        Next
        Speichern(speicher)
    End Sub

    ''' <summary>Das Netz nimmt die SMS, zieht ihren Preis vom Guthaben ab und gibt ihre Referenznummer.</summary>
    Private Function Senden(ByVal Nummer As String, ByVal Text As String) As Integer
        Dim datei As String = Path.Combine(Ordner, "Gesendet.txt")
        File.AppendAllText(datei, Nummer & vbTab & Text.Replace(vbLf, " ") & vbLf)
        File.WriteAllText(Path.Combine(Ordner, "Guthaben.txt"), (Guthaben() - PreisSMS).ToString("0.00", Deutsch))
        Return File.ReadAllLines(datei).Length Mod 256
    End Function

    ''' <summary>Das Netz stellt eine SMS zu: sie kommt auf den ersten freien Platz des Speichers.</summary>
    Private Sub Zustellen(ByVal Nummer As String, ByVal Text As String)
        Dim jetzt As DateTimeOffset = DateTimeOffset.Now
        Dim zone As Integer = CInt(jetzt.Offset.TotalMinutes / 15)
        Dim eintrag As String = "REC UNREAD" & vbTab & Nummer & vbTab & jetzt.ToString("yy/MM/dd,HH:mm:ss", CultureInfo.InvariantCulture) & If(zone < 0, "-", "+") & Math.Abs(zone).ToString("00") & vbTab & Text
        Dim speicher As New List(Of String)(Nachrichten())
        Dim frei As Integer = speicher.IndexOf("")
        If frei < 0 Then speicher.Add(eintrag) Else speicher(frei) = eintrag
        Speichern(speicher.ToArray)
    End Sub

    Private Function Nachrichten() As String()
        Dim datei As String = Path.Combine(Ordner, "SMS.txt")
        Return If(File.Exists(datei), File.ReadAllLines(datei), New String() {})
    End Function

    Private Sub Speichern(ByVal Speicher As String())
        File.WriteAllLines(Path.Combine(Ordner, "SMS.txt"), Speicher)
    End Sub

    ''' <summary>Das Guthaben der Karte in EUR (Guthaben.txt, ohne die Datei 10,00).</summary>
    Private Function Guthaben() As Decimal
        Dim datei As String = Path.Combine(Ordner, "Guthaben.txt")
        Return If(File.Exists(datei), Decimal.Parse(File.ReadAllText(datei).Trim, Deutsch), 10D)
    End Function

    Private Sub Protokoll(ByVal Zeile As String)
        File.AppendAllText(Path.Combine(Ordner, "AT.log"), Zeile & vbLf)
    End Sub

    Private Sub Schreiben(ByVal Text As String)
        Dim bytes As Byte() = Encoding.GetEncoding(28591).GetBytes(Text)
        Aus.Write(bytes, 0, bytes.Length)
        Aus.Flush()
    End Sub

End Module
